using System.Drawing;
using System.IO;

namespace System.Windows.Forms
{
    public class HtmlImage : HtmlObject
    {
        internal HtmlImage(HtmlElement element, HtmlEditor editor)
            : base(element, editor)
        {
            Border = new BorderManager(this);
            // Passes border edits on as element property changes.
            Border.PropertyChanged += (o, args) => OnElementPropertyChanged();
        }

        public string Url
        {
            get
            {
                var url = _element.GetAttribute("src");
                if (url.StartsWith("file://", StringComparison.CurrentCultureIgnoreCase))
                {
                    url = url.Substring(7);
                    if (url.StartsWith("/")) url = url.Substring(1);
                    return Uri.UnescapeDataString(url); // Need to unescape white spaces (%20), etc..
                }
                else return url;
            }
            set
            {
                if (File.Exists(value)) _element.SetAttribute("src", "file://" + value);
                else _element.SetAttribute("src", value);
                OnElementPropertyChanged();
            }
        }

        public ImagePosition Position
        {
            get
            {
                if (_element.Style != null)
                {
                    // Matches the "float: left" form with a space, ignoring case, and checks left
                    // before right.
                    if (_element.Style.IndexOf("float: left", StringComparison.InvariantCultureIgnoreCase) >= 0) return ImagePosition.FloatLeft;
                    if (_element.Style.IndexOf("float: right", StringComparison.InvariantCultureIgnoreCase) >= 0) return ImagePosition.FloatRight;
                }
                return ImagePosition.Inline;
            }
            set
            {
                switch (value)
                {
                    // Appends rather than replaces, so the newest float declaration takes effect.
                    case ImagePosition.FloatLeft: _element.Style += ";float:left;"; break;
                    case ImagePosition.FloatRight: _element.Style += ";float:right;"; break;
                    case ImagePosition.Inline: _element.Style += ";float:none;"; break;
                }
                OnElementPropertyChanged();
            }
        }

        public Image Image
        {
            get
            {
                // Loads from Url on each read, so it works only for paths Image.FromFile can open;
                // a web URL throws.
                return Image.FromFile(Url);
            }
        }

        public string AlternativeText
        {
            get
            {
                return _element.GetAttribute("alt");
            }
            set
            {
                _element.SetAttribute("alt", value);
                OnElementPropertyChanged();
            }
        }

        public BorderManager Border { get; private set; }

        /// <summary> Un-resizes the image back to its original size. </summary>
        public void Restore()
        {
            // Clearing the whole inline style also removes the float and border settings written
            // through Position and Border.
            _element.Style = string.Empty;
            OnElementPropertyChanged();
        }

    }
}
