/*
 * Exposes a link element's href, title, text and new-window flag to the editor; each setter writes
 * the attribute or text directly, then calls OnElementPropertyChanged. DeleteLink takes the link
 * out while passing its content on.
 */
using mshtml;

namespace System.Windows.Forms
{
    public class HtmlHyperlink : HtmlObject
    {
        internal HtmlHyperlink(HtmlElement element, HtmlEditor editor)
            : base(element, editor)
        {
        }

        public string Href
        {
            get
            {
                return _element.GetAttribute("href");
            }
            set
            {
                _element.SetAttribute("href", value);
                OnElementPropertyChanged();
            }
        }

        public string Title
        {
            get
            {
                return _element.GetAttribute("title");
            }
            set
            {
                _element.SetAttribute("title", value);
                OnElementPropertyChanged();
            }
        }

        public string Text
        {
            get
            {
                return _element.InnerText;
            }
            set
            {
                _element.InnerText = value;
                OnElementPropertyChanged();
            }
        }

        public bool OpenInNewWindow
        {
            get
            {
                string target = _element.GetAttribute("target");
                // Ignores case, so "_BLANK" also counts; any other or empty target reads as false.
                return string.Compare(target, "_blank", true) == 0;
            }
            set
            {
                _element.SetAttribute("target", value ? "_blank" : null);
                OnElementPropertyChanged();
            }
        }

        public void DeleteLink()
        {
            // The link's inner HTML, text and child tags included, is passed to ReplaceElement
            // before OnDeleteElement is called.
            ReplaceElement(_element.InnerHtml);
            OnDeleteElement();
        }
    }
}
