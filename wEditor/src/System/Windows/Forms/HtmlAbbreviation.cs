/*
 * Wraps an abbreviation element so the editor can read and set its text and title, calling
 * OnElementPropertyChanged after each write.
 */
namespace System.Windows.Forms
{
    internal class HtmlAbbreviation : HtmlObject
    {
        internal HtmlAbbreviation(HtmlElement element, HtmlEditor editor)
            : base(element, editor)
        {
        }

        public string Text
        {
            get
            {
                return _element.InnerText;
            }
            set
            {
                // InnerText replaces any child markup with plain text.
                _element.InnerText = value;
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
    }
}
