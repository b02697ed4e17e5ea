// Stand-in for the Internet Explorer DOM interop (mshtml): only the interfaces and members wEditor
// calls, declared as the COM dispatch interfaces they are (IIDs and DISPIDs of MSHTML), so that on
// Windows the document of a WebBrowser binds to them. Mono's WebBrowser has no engine and hands out
// no DOM. The HTMLDocument coclass is a plain managed document here (no COM activation, which
// Mono cannot do): it only keeps the style sheets created on it and has no layout.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace mshtml
{
    [ComImport, Guid("3050F1FF-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IHTMLElement
    {
        [DispId(-2147417611)]
        void setAttribute([MarshalAs(UnmanagedType.BStr)] string strAttributeName, object AttributeValue, int lFlags = 1);

        [DispId(-2147417610)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string getAttribute([MarshalAs(UnmanagedType.BStr)] string strAttributeName, int lFlags = 0);
    }

    [ComImport, Guid("3050F2E3-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IHTMLStyleSheet
    {
        [DispId(1014)]
        string cssText { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
    }

    [ComImport, Guid("332C4425-26CB-11D0-B483-00C04FD90119"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IHTMLDocument2
    {
        [DispId(1068)]
        IHTMLElement elementFromPoint(int x, int y);

        [DispId(1071)]
        IHTMLStyleSheet createStyleSheet([MarshalAs(UnmanagedType.BStr)] string bstrHref = "", int lIndex = -1);
    }

    [ComImport, Guid("626FC520-A41E-11CF-A731-00A0C9082637"), CoClass(typeof(HTMLDocumentClass))]
    public interface HTMLDocument : IHTMLDocument2
    {
    }

    /// <summary>A detached document: it holds the style sheets created on it, in order.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class HTMLDocumentClass : HTMLDocument
    {
        private readonly List<IHTMLStyleSheet> styleSheets = new List<IHTMLStyleSheet>();

        /// <summary>Nothing is laid out, so no element lies at any point.</summary>
        public IHTMLElement elementFromPoint(int x, int y)
        {
            return null;
        }

        /// <summary>Adds an empty sheet at lIndex (at the end when -1 or out of range).</summary>
        public IHTMLStyleSheet createStyleSheet(string bstrHref = "", int lIndex = -1)
        {
            HTMLStyleSheet sheet = new HTMLStyleSheet();
            if (lIndex < 0 || lIndex > styleSheets.Count) styleSheets.Add(sheet);
            else styleSheets.Insert(lIndex, sheet);
            return sheet;
        }

        private class HTMLStyleSheet : IHTMLStyleSheet
        {
            public string cssText { get; set; } = "";
        }
    }
}
