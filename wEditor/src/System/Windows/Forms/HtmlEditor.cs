using System.ComponentModel;
using ScintillaNET;

namespace System.Windows.Forms
{
    /// <summary> Command ids of HtmlEditor.Exec; each name is the browser's execCommand id. </summary>
    public enum HtmlAction
    {
        Bold,
        italic,
        underline,
        justifyLeft,
        justifyCenter,
        justifyRight,
        justifyFull,
        fontName,
        foreColor,
        BackColor,
        createLink,
        unlink,
        redo,
        undo,
        encrase,
        decrase
    }

    /// <summary> How an image floats in the text. </summary>
    public enum ImagePosition
    {
        Inline,
        FloatLeft,
        FloatRight
    }

    /// <summary> The CSS border styles; written into CSS in lower case. </summary>
    public enum BorderType
    {
        None,
        Solid,
        Dotted,
        Dashed,
        Double,
        Groove,
        Ridge,
        Inset,
        Outset
    }

    /// <summary>
    /// WYSIWYG HTML composer: a DynamicWebBrowser whose body is edited in place through the
    /// browser's editing commands. Where the browser has no engine (its Document stays null) the
    /// body is only kept as text and the commands do nothing.
    /// </summary>
    public class HtmlEditor : UserControl
    {
        // Page-side helpers that DynamicWebBrowser calls through Document.InvokeScript. They sit
        // in the head, so they never show in the edited body.
        private const string PageScript =
            "function ReplaceJS(id,js){var o=document.getElementById(id);if(o)o.parentNode.removeChild(o);" +
            "var s=document.createElement('script');s.id=id;s.text=js;document.getElementsByTagName('head')[0].appendChild(s);}" +
            "function ReplaceStyle(id,css){var o=document.getElementById(id);if(o)o.parentNode.removeChild(o);" +
            "var s=document.createStyleSheet();s.owningElement.id=id;s.cssText=css;}" +
            "function ReplaceElement(a,b){a.parentNode.replaceChild(b,a);}" +
            "function DeleteElement(a){a.parentNode.removeChild(a);}" +
            "function GetComputedStyle(e,n){var c=e.currentStyle;return n?c[n]:c;}";

        /// <summary> Occurs when the selection or the caret of the composer changes. </summary>
        public event EventHandler UpdateUI;

        public HtmlEditor()
        {
            WebBrowser = new DynamicWebBrowser();
            // The page carries the helpers before the browser initializes, so the styles and
            // scripts it applies then already find them.
            WebBrowser.SetHeader(string.Format(
                "<html><head><meta http-equiv=\"Content-Type\" content=\"text/html; charset={0}\" />" +
                "<link rel=\"stylesheet\" type=\"text/css\" href=\"{1}\"><script type=\"text/javascript\">{2}</script></head><body></body></html>",
                WebBrowser.Charset, WebBrowser.ExternalCSS, PageScript));
            WebBrowser.Initialized += (s, e) => Document.AttachEventHandler("onselectionchange", (d, a) => OnUpdateUI());
            Controls.Add(WebBrowser);
        }

        [Browsable(false)]
        public DynamicWebBrowser WebBrowser { get; }

        public string BaseUrl { get; set; }

        public bool OnInsert { get; set; }

        public bool IsDefaultContextMenuEnabled
        {
            get { return WebBrowser.IsWebBrowserContextMenuEnabled; }
            set { WebBrowser.IsWebBrowserContextMenuEnabled = value; }
        }

        public bool ReadOnly
        {
            get { return WebBrowser.ReadOnly; }
            set { WebBrowser.ReadOnly = value; }
        }

        public string Style
        {
            get { return WebBrowser.Style; }
            set { WebBrowser.Style = value; }
        }

        public bool WrapText
        {
            get { return WebBrowser.WrapText; }
            set { WebBrowser.WrapText = value; }
        }

        [Browsable(false)]
        public HtmlDocument Document => WebBrowser.Document;

        /// <summary>
        /// The body's HTML; before the page has loaded, the HTML that it will be given.
        /// </summary>
        [Browsable(false)]
        public string BodyHTML
        {
            get { return WebBrowser.BodyHTML ?? ""; }
            set { WebBrowser.BodyHTML = value; }
        }

        /// <summary> The element under the caret, or the selected control (an image, a table). </summary>
        [Browsable(false)]
        public HtmlElement ActiveElement
        {
            get
            {
                if (Document == null) return null;
                dynamic selection = ((dynamic)Document.DomDocument).selection;
                dynamic range = selection.createRange();
                return FindElementByDomObject(selection.type == "Control" ? range.item(0) : range.parentElement());
            }
        }

        /// <summary> Switches the body to editing mode. </summary>
        public void EditorON()
        {
            ReadOnly = false;
        }

        /// <summary> Replaces the composer body with the given HTML. </summary>
        public void SetHTML(string html)
        {
            BodyHTML = html;
        }

        /// <summary>
        /// Loads the code editor's HTML into the composer: its selection when useSelection is set
        /// and text is selected, else the whole text; with append it goes in at the caret.
        /// </summary>
        public void InsertHTML(Scintilla editor, bool useSelection, bool append)
        {
            string html = useSelection && editor.SelectedText != "" ? editor.SelectedText : editor.Text;
            if (append) InsertHtml(html, false);
            else SetHTML(html);
        }

        /// <summary> Inserts an HTML fragment at the caret, selecting it when select is set. </summary>
        public void InsertHtml(string html, bool select)
        {
            if (Document == null) return;
            dynamic range = ((dynamic)Document.DomDocument).selection.createRange();
            range.pasteHTML(html);
            if (select) range.select();
            OnUpdateUI();
        }

        public void DeleteSelection()
        {
            if (Document != null) Document.ExecCommand("Delete", false, null);
        }

        /// <summary> The browser's command id of an action: the font size steps run FontSize. </summary>
        public static string CommandId(HtmlAction action)
        {
            return action == HtmlAction.encrase || action == HtmlAction.decrase ? "FontSize" : action.ToString();
        }

        /// <summary>
        /// The font size one step up or down from the current one (1 to 7; 3 when the selection
        /// has no single size).
        /// </summary>
        public static int StepFontSize(object current, bool up)
        {
            int size = current is int ? (int)current : 3;
            return Math.Max(1, Math.Min(7, size + (up ? 1 : -1)));
        }

        /// <summary>
        /// Runs the command and returns its state afterwards (for example whether the selection is
        /// now bold).
        /// </summary>
        public bool Exec(HtmlAction action, object value = null, bool showUI = false)
        {
            if (Document == null) return false;
            if (action == HtmlAction.encrase || action == HtmlAction.decrase)
                value = StepFontSize(((dynamic)Document.DomDocument).queryCommandValue("FontSize"), action == HtmlAction.encrase);
            Document.ExecCommand(CommandId(action), showUI, value);
            OnUpdateUI();
            return QueryState(action);
        }

        /// <summary> Whether the command is on at the caret (bold text, centred paragraph ...). </summary>
        public bool QueryState(HtmlAction action)
        {
            return Document != null && (bool)((dynamic)Document.DomDocument).queryCommandState(CommandId(action));
        }

        /// <summary> Maps a DOM node of the document back to its HtmlElement. </summary>
        public HtmlElement FindElementByDomObject(object domObject)
        {
            if (Document == null || domObject == null) return null;
            foreach (HtmlElement element in Document.All)
            {
                if (element.DomElement == domObject) return element;
            }
            return null;
        }

        protected virtual void OnUpdateUI()
        {
            UpdateUI?.Invoke(this, EventArgs.Empty);
        }
    }
}
