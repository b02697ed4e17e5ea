// Stand-in for the Internet Explorer DOM interop (mshtml): plain interfaces with only the members
// wEditor calls, written from its callers. Mono has no COM and its WebBrowser has no engine, so it
// hands out no DOM. HTMLDocument is a plain managed document here, with no layout.
namespace mshtml
{
    public interface IHTMLElement
    {
        void setAttribute(string name, string value, int flags);

        string getAttribute(string name, int flags);
    }

    public interface IHTMLStyleSheet
    {
        string cssText { get; set; }
    }

    public interface IHTMLDocument2
    {
        IHTMLElement elementFromPoint(int x, int y);

        IHTMLStyleSheet createStyleSheet(string href, int index);
    }

    /// <summary>A detached document: nothing is laid out, and its style sheets are new and empty.</summary>
    public class HTMLDocument : IHTMLDocument2
    {
        public IHTMLElement elementFromPoint(int x, int y)
        {
            return null;
        }

        public IHTMLStyleSheet createStyleSheet(string href, int index)
        {
            return new HTMLStyleSheet();
        }

        private class HTMLStyleSheet : IHTMLStyleSheet
        {
            public string cssText { get; set; } = "";
        }
    }
}
