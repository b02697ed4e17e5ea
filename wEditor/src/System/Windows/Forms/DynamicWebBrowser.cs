/*
 * Hosts an editable HTML page in the WinForms WebBrowser and keeps editor settings (charset, body
 * markup, read-only, wrapping, user scripts and styles) in fields until the page first finishes
 * loading. The constructor loads a template document and subscribes OnInitialize to
 * DocumentCompleted. OnInitialize sets IsInitialized and replays the stored fields through the
 * property setters, which from then on write straight to the live DOM or call page script
 * functions. The nested site class swaps in its own IDocHostUIHandler through COM aggregation,
 * forwarding each call to the WebBrowserSite implementation and adding one host flag in
 * GetHostInfo. BorderManager reads an element's CSS border and rewrites it on that element and its
 * table cells.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using static System.Windows.Forms.DynamicWebBrowser.NativeMethods;
using System.Windows.Forms.Design;
using mshtml;
using System.Linq;
using System.Web;

namespace System.Windows.Forms
{
    public class DynamicWebBrowser : WebBrowser
    {

        /// <summary>
        /// Body markup held until OnInitialize pushes it into the page; it is set to null once it
        /// has been applied.
        /// </summary>
        protected string _body;
        /// <summary>
        /// Written into the template's meta tag by the constructor; later changes go through the
        /// Charset setter.
        /// </summary>
        protected string _charset;
        protected bool _readOnly;
        /// <summary>
        /// Null or empty means no user scripts or style; OnInitialize replays these two only when
        /// they are non-empty.
        /// </summary>
        protected string _scripts;
        protected string _style;
        protected bool _wrapText;


        /// <summary> Gets or sets the URL to an external CSS for the Html </summary>
        public string ExternalCSS { get; set; } = wEditor.Settings.Default.StartCSS;

        /// <summary> Retrieves the position of the text input caret. </summary>
        [DllImport("user32.dll")]
        public static extern bool GetCaretPos(ref Point pt);



        /// <summary>
        /// Makes the browser control use ImprovedWebBrowserSite, so its UI handler queries reach
        /// the custom handler instead of the stock WebBrowserSite one.
        /// </summary>
        protected override WebBrowserSiteBase CreateWebBrowserSiteBase() { return new ImprovedWebBrowserSite(this); }

        public DynamicWebBrowser()
        {
            Dock = DockStyle.Fill;
            WebBrowserShortcutsEnabled = true;
            AllowNavigation = true;
            // Any exception from these two setters is swallowed, so construction carries on
            // without them.
            try { AllowWebBrowserDrop = false; }
            catch { }
            try { ScriptErrorsSuppressed = true; }
            catch { }
            // Starts from about:blank; the template assigned to DocumentText below then replaces
            // that page.
            Navigate("about:blank");
            // Stays false until OnInitialize runs, so until then the property setters only store
            // their values in fields.
            IsInitialized = false;
            _charset = "UTF-8";
            _readOnly = true;
            _wrapText = true;
            _scripts = _style = null;





            string bodyHtml = "";
            // Subscribed before DocumentText is assigned, so the completion of the template load
            // is not missed; the handler detaches itself on its first call.
            DocumentCompleted += OnInitialize;
            // Template placeholders: {0} is the charset in the meta tag, {1} the contents of the
            // inline style block, {2} ExternalCSS as a stylesheet link. The body starts empty;
            // stored BodyHTML is inserted later by OnInitialize.
            DocumentText = string.Format(
@"<html>
<head>
    <meta http-equiv=""Content-Type"" content=""text/html; charset={0}"" />
<link rel=""stylesheet"" type=""text / css"" href=""{2}"">
<style type=""text/css"">{1}</style>
</ head>
<body></body>
</html>", _charset, bodyHtml , ExternalCSS);
        }

        /// <summary> Occurs when the control is initialized. </summary>
        public event EventHandler Initialized;

        /// <summary> Gets or sets the address (URL/location) to show in the web browser control. </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Uri Url { get { return base.Url; } set { base.Url = value; } }

        /// <summary> Gets a value indicating whether the control has been initialized. </summary>
        public bool IsInitialized { get; private set; }



        /// <summary> Sets the html that is the top of the Html Document </summary>
        /// <remarks> Should always be called before the DynamicWebBrowser is initialized</remarks>
        /// <param name="html"> top of the html document like html/head/title/</param>
        public void SetHeader(string html)
        {
            // Replaces the entire document with the given markup. OnInitialize detaches after its
            // first run, so once initialized nothing reapplies the stored body, read-only or wrap
            // settings to the new document.
            Navigate("about:blank");
            DocumentText = html;
        }


        public IHTMLElement CurrentElement
        {
            get
            {
                // Goes through the MSHTML document interface because elementFromPoint is called on
                // IHTMLDocument2 here.
                var doc = (IHTMLDocument2)Document.DomDocument;
                Point p = new Point();
                // The caret position is hit-tested as a client point in the document. The bool
                // result is not checked, so if no position is returned the lookup uses (0, 0).
                GetCaretPos(ref p);
                return doc.elementFromPoint(p.X, p.Y);
            }
        }


        /// <summary> Gets or sets the character set that is defined for the contents. </summary>
        [DefaultValue("UTF-8")]
        public string Charset
        {
            get
            {
                return _charset;
            }
            set
            {
                _charset = value;
                // Before initialization only the field changes; OnInitialize does not replay
                // Charset, so the page keeps the charset written by the constructor.
                if (IsInitialized)
                {
                    foreach (HtmlElement element in Document.GetElementsByTagName("meta"))
                    {
                        // Falls back to the name attribute when http-equiv is empty, so both meta
                        // forms are matched; the comparison below ignores case.
                        string httpEquiv = element.GetAttribute("http-equiv") != String.Empty ? element.GetAttribute("http-equiv") : element.GetAttribute("name");
                        if (string.Compare(httpEquiv, "Content-Type", true) == 0)
                        {
                            element.SetAttribute("content", "text/html; charset=" + _charset);
                        }
                    }
                }
            }
        }

        /// <summary> Gets or sets the HTML content in the body of the browser. </summary>
        [DefaultValue("")]
        public string BodyHTML
        {
            get
            {
                // Reads the live body after initialization and the stored _body before it.
                return IsInitialized ? Document.Body.InnerHtml : _body;
            }
            set
            {
                if (IsInitialized)
                {
                    // Goes through SetInnerHtml, so an exception raised by the browser for the
                    // markup is discarded instead of reaching the caller.
                    SetInnerHtml(Document.Body, value);
                }
                else
                {
                    _body = value;
                }
            }
        }

        /// <summary>
        /// Assigns InnerHtml and swallows any exception the browser raises for the markup.
        /// </summary>
        public void SetInnerHtml(HtmlElement element, string html)
        {
            try
            {
                element.InnerHtml = html;
            }
            catch (Exception)
            {
            }
        }

        /// <summary> Gets or sets the inner text of the browser. </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string Text
        {
            set
            {
                // Unlike the other properties, Text always works on the live body with no stored
                // copy, so it needs a loaded document; setting InnerText replaces the body markup
                // with plain text.
                Document.Body.InnerText = value;
            }
            get
            {
                return Document.Body.InnerText;
            }
        }

        /// <summary> Gets or sets whether the user can edit (part of) the document. </summary>
        [DefaultValue(true)]
        public bool ReadOnly
        {
            set
            {
                _readOnly = value;
                // Maps ReadOnly to the inverse contentEditable value on body: true gives "false",
                // false gives "true". Skipped in design mode, so the designer's document is left
                // as it is.
                if (IsInitialized && !DesignMode) Document.Body.SetAttribute("contentEditable", value ? "false" : "true");
            }
            get
            {
                return _readOnly;
            }
        }

        /// <summary> Gets or sets whether to wrap the text in the contained body or not </summary>
        [DefaultValue(true)]
        public bool WrapText
        {
            get
            {
                return _wrapText;
            }
            set
            {
                _wrapText = value;
                // Wrapping passes null for noWrap; turning wrapping off sets noWrap to "true".
                if (IsInitialized) Document.Body.SetAttribute("noWrap", value ? null : "true");
            }
        }

        /// <summary> Gets or sets the script element that hold the user defined JavaScripts that will run in the browser. </summary>
        [DefaultValue(null), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", typeof(System.Drawing.Design.UITypeEditor))]
        public string Scripts
        {
            get
            {
                return _scripts;
            }
            set
            {
                _scripts = value;
                // Calls a page script named ReplaceJS with the element id user-scripts and the new
                // code; the loaded page has to define that function for this to have any effect.
                if (IsInitialized) Document.InvokeScript("ReplaceJS", new object[] { "user-scripts", value });
            }
        }

        /// <summary> Gets or sets the style element that holds the user defined styles within the browser. </summary>
        [DefaultValue(null), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", typeof(System.Drawing.Design.UITypeEditor))]
        public string Style
        {
            get
            {
                return _style;
            }
            set
            {
                _style = value;
                // Calls a page script named ReplaceStyle with the element id user-style and the
                // new CSS; the loaded page has to define that function.
                if (IsInitialized) Document.InvokeScript("ReplaceStyle", new object[] { "user-style", value });
            }
        }

        /// <summary> Replaces an existing element. </summary>
        /// <param name="original"> The existing element to be replaced. </param>
        /// <param name="replacement"> The element that will replace the existing element. </param>
        public void ReplaceElement(HtmlElement original, HtmlElement replacement)
        {
            // Use javascript because replacing a html element through DomElement does not work.
            Document.InvokeScript("ReplaceElement", new object[] { original.DomElement, replacement.DomElement });
        }

        /// <summary> Deletes an existing element. </summary>
        /// <param name="element"> The existing element to be deleted. </param>
        public void RemoveElement(HtmlElement element)
        {
            // Deletion is also done in page script, by passing the raw DOM element to a function
            // named DeleteElement.
            Document.InvokeScript("DeleteElement", new object[] { element.DomElement });
        }

        /// <summary> Gets the computed styles for an element. </summary>
        /// <param name="element"> The existing element to get the computed styles from. </param>
        /// <param name="style"> String containing semi colon seperated styles. </param>
        public object GetComputedStyle(HtmlElement element, string style = null)
        {
            // Returns whatever the page's GetComputedStyle function returns; a null style is
            // passed on to it as is.
            return Document.InvokeScript("GetComputedStyle", new object[] { element.DomElement, style });
        }


        /// <summary> Occurs when the document has finished loading. </summary>
        protected virtual void OnInitialize(object sender,
            WebBrowserDocumentCompletedEventArgs webBrowserDocumentCompletedEventArgs)
        {
            // Detaching first keeps later navigations from running initialization again, and the
            // IsInitialized check stops a repeat call.
            DocumentCompleted -= OnInitialize;
            if (IsInitialized) return;

            // Set before the fields are replayed, so each setter below writes to the live document
            // instead of storing its value again.
            IsInitialized = true;

            // Replays the stored fields through the setters. Style and scripts are skipped when
            // empty, so no page-script call is made for them.
            BodyHTML = _body;
            if (!string.IsNullOrEmpty(_style)) Style = _style;
            if (!string.IsNullOrEmpty(_scripts)) Scripts = _scripts;
            ReadOnly = _readOnly;
            WrapText = _wrapText;

            // OnInitialized
            if (Initialized != null) Initialized(this, EventArgs.Empty);
            // Cleared after the event is raised; from here on BodyHTML reads only the live body.
            _body = null;
        }

        /// <summary> Returns a string that represents the current object. </summary>
        public override string ToString()
        {
            // BodyHTML here shows the live body after initialization and the stored value before
            // it.
            return string.Format(
                "Charset: {0}\r\nReadonly: {1}\r\nWrap: {2}\r\nBody: {3}",
                Charset, ReadOnly, WrapText, BodyHTML);
        }





































        /// <summary>
        /// Replaces the browser's IDocHostUIHandler while still reaching the stock one.
        /// GetInterface answers queries for that interface with this object's own implementation,
        /// and an aggregated Inner object exposes the WebBrowserSite implementation as
        /// _baseIDocHostUIHandler, to which every handler method forwards. ClassInterface None
        /// keeps the runtime from generating a class interface for this type.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        protected class ImprovedWebBrowserSite :
            WebBrowserSite, IDocHostUIHandler, IDisposable,
            System.Runtime.InteropServices.ICustomQueryInterface
        {

            private DynamicWebBrowser _host;
            /// <summary>
            /// Stock handler reached through aggregation; calls on it run WebBrowserSite's
            /// implementation, not the explicit ones in this class.
            /// </summary>
            private IDocHostUIHandler _baseIDocHostUIHandler;
            /// <summary>
            /// Raw COM pointers owned by this site and released in Dispose; each one is reset to
            /// zero after release, so a second Dispose does not release it again.
            /// </summary>
            private IntPtr _unkInnerAggregated;
            private IntPtr _unkOuter;
            private Inner _inner;

            public ImprovedWebBrowserSite(System.Windows.Forms.WebBrowser host)
                : base(host)
            {
                _host = (DynamicWebBrowser)host;
                // GetIUnknownForObject returns a counted reference to this object's IUnknown,
                // which becomes the controlling outer for the aggregation below.
                _unkOuter = Marshal.GetIUnknownForObject(this);
                // The extra AddRef keeps the outer alive while aggregation runs and is dropped in
                // the finally block, so only the reference from GetIUnknownForObject remains until
                // Dispose.
                Marshal.AddRef(_unkOuter);
                try
                {
                    _inner = new Inner(this);
                    // Inner is aggregated under this object, so queries on the aggregated pointer
                    // go to Inner.GetInterface and not to this class's GetInterface.
                    _unkInnerAggregated = Marshal.CreateAggregatedObject(_unkOuter, _inner);
                    // Gives a typed wrapper whose calls go wherever Inner's answer points, which
                    // is the base WebBrowserSite implementation.
                    _baseIDocHostUIHandler = (IDocHostUIHandler)Marshal.GetTypedObjectForIUnknown(_unkInnerAggregated, typeof(IDocHostUIHandler));
                }
                finally
                {
                    Marshal.Release(_unkOuter);
                }
            }
            ~ImprovedWebBrowserSite()
            {
            }
            /// <summary>
            /// Disposes the base site first, then drops the handler and releases both COM pointers;
            /// the zero checks make repeated calls harmless.
            /// </summary>
            void IDisposable.Dispose()
            {
                Dispose();
                _baseIDocHostUIHandler = null;
                if (_unkInnerAggregated != IntPtr.Zero)
                {
                    Marshal.Release(_unkInnerAggregated);
                    _unkInnerAggregated = IntPtr.Zero;
                }
                if (_unkOuter != IntPtr.Zero)
                {
                    Marshal.Release(_unkOuter);
                    _unkOuter = IntPtr.Zero;
                }
            }

            //Begin: ICustomQueryInterface Members
            public CustomQueryInterfaceResult GetInterface(ref Guid iid, out IntPtr ppv)
            {
                // Only IDocHostUIHandler is intercepted; Ignore mode stops the runtime from
                // calling back into this method while it builds the pointer.
                if (iid == typeof(IDocHostUIHandler).GUID)
                {
                    ppv = Marshal.GetComInterfaceForObject(this, typeof(IDocHostUIHandler), CustomQueryInterfaceMode.Ignore);
                }
                else
                {
                    ppv = IntPtr.Zero;
                    // NotHandled lets the runtime run its normal QueryInterface for every other
                    // interface.
                    return CustomQueryInterfaceResult.NotHandled;
                }
                return CustomQueryInterfaceResult.Handled;
            }
            //End: ICustomQueryInterface Members

            int IDocHostUIHandler.ShowContextMenu(int dwID, ref NativeMethods.POINT pt, IntPtr pcmdtReserved, IntPtr pdispReserved)
            {
                return _baseIDocHostUIHandler.ShowContextMenu(dwID, ref pt, pcmdtReserved, pdispReserved);
            }

            /// <summary>
            /// The only handler method that changes behaviour: it takes the stock host info and ORs
            /// in DIV_BLOCKDEFAULT, which in MSHTML editing makes a div, not a paragraph, the
            /// default block element. The stock HRESULT is returned unchanged.
            /// </summary>
            int IDocHostUIHandler.GetHostInfo(ref DOCHOSTUIINFO info)
            {
                int hr = _baseIDocHostUIHandler.GetHostInfo(ref info);
                info.dwFlags = info.dwFlags | (int)DOCHOSTUIFLAG.DIV_BLOCKDEFAULT;

                return hr;
            }

            int IDocHostUIHandler.ShowUI(int dwID, IntPtr activeObject,
                IntPtr commandTarget, IntPtr frame, IntPtr doc)
            {
                return _baseIDocHostUIHandler.ShowUI(dwID, activeObject, commandTarget, frame, doc);
            }

            int IDocHostUIHandler.HideUI()
            {
                return _baseIDocHostUIHandler.HideUI();
            }
            int IDocHostUIHandler.UpdateUI()
            {
                return _baseIDocHostUIHandler.UpdateUI();
            }

            int IDocHostUIHandler.EnableModeless(bool fEnable)
            {
                return _baseIDocHostUIHandler.EnableModeless(fEnable);
            }

            int IDocHostUIHandler.OnDocWindowActivate(bool fActivate)
            {
                return _baseIDocHostUIHandler.OnDocWindowActivate(fActivate);
            }

            int IDocHostUIHandler.OnFrameWindowActivate(bool fActivate)
            {
                return _baseIDocHostUIHandler.OnFrameWindowActivate(fActivate);
            }

            int IDocHostUIHandler.ResizeBorder(ref NativeMethods.COMRECT rect, IntPtr doc, bool fFrameWindow)
            {
                return _baseIDocHostUIHandler.ResizeBorder(ref rect, doc, fFrameWindow);
            }

            int IDocHostUIHandler.TranslateAccelerator(ref NativeMethods.MSG msg, ref Guid group, int nCmdID)
            {
                return _baseIDocHostUIHandler.TranslateAccelerator(ref msg, ref group, nCmdID);
            }

            int IDocHostUIHandler.GetOptionKeyPath(string[] pbstrKey, int dw)
            {
                return _baseIDocHostUIHandler.GetOptionKeyPath(pbstrKey, dw);
            }

            int IDocHostUIHandler.GetDropTarget(IntPtr pDropTarget, out IntPtr ppDropTarget)
            {
                // Writes a trace line to the debug output before forwarding.
                Debug.Print("IDocHostUIHandler.GetDropTarget");
                return _baseIDocHostUIHandler.GetDropTarget(pDropTarget, out ppDropTarget);
            }


            int IDocHostUIHandler.GetExternal(out object ppDispatch)
            {
                return _baseIDocHostUIHandler.GetExternal(out ppDispatch);
            }

            int IDocHostUIHandler.TranslateUrl(int dwTranslate, string strURLIn, out string pstrURLOut)
            {
                return _baseIDocHostUIHandler.TranslateUrl(dwTranslate, strURLIn, out pstrURLOut);
            }

            int IDocHostUIHandler.FilterDataObject(IntPtr pDO, out IntPtr ppDORet)
            {
                return _baseIDocHostUIHandler.FilterDataObject(pDO, out ppDORet);
            }

            /// <summary>
            /// Inner object for the aggregation. It answers only for interfaces implemented by the
            /// outer's base type and returns the outer's own COM interface built in Ignore mode,
            /// which skips the outer's GetInterface and so reaches the base implementation.
            /// </summary>
            private class Inner : ICustomQueryInterface, IDisposable
            {
                private object _outer;
                private Type[] _interfaces;
                public Inner(object outer)
                {
                    _outer = outer;
                    // The base type of ImprovedWebBrowserSite is WebBrowserSite, so the list holds
                    // that class's interfaces and not the ones the derived site adds.
                    _interfaces = _outer.GetType().BaseType.GetInterfaces();
                }
                public CustomQueryInterfaceResult GetInterface(ref Guid iid, out IntPtr ppv)
                {
                    if (_outer != null)
                    {
                        // Copied into a local because a ref parameter cannot be captured by the
                        // lambda.
                        var g = iid;
                        var type = _interfaces.FirstOrDefault(t => t.GUID == g);
                        if (type != null)
                        {
                            var i = Marshal.GetComInterfaceForObject(_outer, type, CustomQueryInterfaceMode.Ignore);
                            if (i != IntPtr.Zero)
                            {
                                ppv = i;
                                return CustomQueryInterfaceResult.Handled;
                            }
                        }
                    }

                    ppv = IntPtr.Zero;
                    // Failed rather than NotHandled, so unknown interfaces are refused outright
                    // instead of going to the default lookup. It is also returned after Dispose,
                    // when _outer is null.
                    return CustomQueryInterfaceResult.Failed;
                }
                ~Inner()
                {
                    Debug.Print("Inner object finalized.");
                }
                /// <summary>
                /// Only clears references; the COM pointers belong to the outer site, which
                /// releases them.
                /// </summary>
                public void Dispose()
                {
                    _outer = null;
                    _interfaces = null;
                }
            }
        }

        /// <summary>
        /// COM declarations used by the custom site. Struct field order and interface method order
        /// follow the native layout and vtable, so neither may be reordered.
        /// </summary>
        public static class NativeMethods
        {
            #region InteropStructs
            [StructLayout(LayoutKind.Sequential)]
            public struct COMRECT
            {
                public int left;
                public int top;
                public int right;
                public int bottom;
            }

            /// <summary>
            /// GetHostInfo edits dwFlags of this struct in place through the ref parameter.
            /// </summary>
            [StructLayout(LayoutKind.Sequential)]
            public struct DOCHOSTUIINFO
            {
                [MarshalAs(UnmanagedType.U4)]
                public int cbSize;
                [MarshalAs(UnmanagedType.I4)]
                public int dwFlags;
                [MarshalAs(UnmanagedType.I4)]
                public int dwDoubleClick;
                [MarshalAs(UnmanagedType.I4)]
                public int dwReserved1;
                [MarshalAs(UnmanagedType.I4)]
                public int dwReserved2;
            };

            [StructLayout(LayoutKind.Sequential)]
            public struct MSG
            {
                public IntPtr hwnd;// The handle to the window whose window procedure receives the message. 
                public int message;// The message identifier. An application can only use the low word; the high word is reserved by the system.
                public IntPtr wParam;
                public IntPtr lParam;
                public int time;
                /// <summary>
                /// Private; nothing in this code reads the message's point.
                /// </summary>
                private POINT pt;
            }

            [StructLayout(LayoutKind.Sequential)]
            public struct POINT
            {
                public int x;
                public int y;
            }
            #endregion InteropStructs


            #region InteropEnums
            public enum DOCHOSTUIDBLCLICK
            {
                DEFAULT = 0,
                SHOWPROPERTIES = 1,
                SHOWCODE = 2
            }

            /// <summary>
            /// Single-bit flags meant to be combined with OR, as GetHostInfo does; bit 15 has no
            /// member here.
            /// </summary>
            [Flags]
            public enum DOCHOSTUIFLAG
            {
                DIALOG = (1 << 0),
                DISABLE_HELP_MENU = (1 << 1),
                NO3DBORDER = (1 << 2),
                SCROLL_NO = (1 << 3),
                DISABLE_SCRIPT_INACTIVE = (1 << 4),
                OPENNEWWIN = (1 << 5),
                DISABLE_OFFSCREEN = (1 << 6),
                FLAT_SCROLLBAR = (1 << 7),
                DIV_BLOCKDEFAULT = (1 << 8),
                ACTIVATE_CLIENTHIT_ONLY = (1 << 9),
                OVERRIDEBEHAVIORFACTORY = (1 << 10),
                CODEPAGELINKEDFONTS = (1 << 11),
                URL_ENCODING_DISABLE_UTF8 = (1 << 12),
                URL_ENCODING_ENABLE_UTF8 = (1 << 13),
                ENABLE_FORMS_AUTOCOMPLETE = (1 << 14),
                ENABLE_INPLACE_NAVIGATION = (1 << 16),
                IME_ENABLE_RECONVERSION = (1 << 17),
                THEME = (1 << 18),
                NOTHEME = (1 << 19),
                NOPICS = (1 << 20),
                NO3DOUTERBORDER = (1 << 21),
                DISABLE_EDIT_NS_FIXUP = (1 << 22),
                LOCAL_MACHINE_ACCESS_CHECK = (1 << 23),
                DISABLE_UNTRUSTEDPROTOCOL = (1 << 24),
                HOST_NAVIGATES = (1 << 25),
                ENABLE_REDIRECT_NOTIFICATION = (1 << 26),
                USE_WINDOWLESS_SELECTCONTROL = (1 << 27),
                USE_WINDOWED_SELECTCONTROL = (1 << 28),
                ENABLE_ACTIVEX_INACTIVATE_MODE = (1 << 29),
                DPI_AWARE = (1 << 30)
            }

            #endregion InteropEnums
            /// <summary>
            /// InterfaceIsIUnknown binds the methods by position, so the order below must match the
            /// native interface. PreserveSig on each method hands back the HRESULT as an int
            /// instead of turning failures into exceptions, which lets the site forward codes
            /// unchanged.
            /// </summary>
            [ComImport, Guid("BD3F23C0-D43E-11CF-893B-00AA00BDCE1A"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
            public interface IDocHostUIHandler
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int ShowContextMenu(
                    [In, MarshalAs(UnmanagedType.U4)] int dwID,
                    [In] ref POINT pt,
                    [In] IntPtr pcmdtReserved,
                    [In] IntPtr pdispReserved);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int GetHostInfo(
                    [In, Out] ref DOCHOSTUIINFO info);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int ShowUI(
                    [In, MarshalAs(UnmanagedType.I4)] int dwID,
                    [In] IntPtr activeObject,
                    [In] IntPtr commandTarget,
                    [In] IntPtr frame,
                   [In] IntPtr doc);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int HideUI();

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int UpdateUI();

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int EnableModeless(
                    [In, MarshalAs(UnmanagedType.Bool)] bool fEnable);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int OnDocWindowActivate(
                [In, MarshalAs(UnmanagedType.Bool)] bool fActivate);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int OnFrameWindowActivate(
                    [In, MarshalAs(UnmanagedType.Bool)] bool fActivate);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int ResizeBorder(
                    [In] ref COMRECT rect,
                    [In] IntPtr doc,
                    bool fFrameWindow);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int TranslateAccelerator(
                    [In] ref MSG msg,
                    [In] ref Guid group,
                    [In, MarshalAs(UnmanagedType.I4)] int nCmdID);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int GetOptionKeyPath(
                    [Out, MarshalAs(UnmanagedType.LPArray)] string[] pbstrKey,
                    [In, MarshalAs(UnmanagedType.U4)] int dw);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int GetDropTarget(
                    [In] IntPtr pDropTarget,
                    out IntPtr ppDropTarget);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int GetExternal(
                    [MarshalAs(UnmanagedType.IDispatch)]
                            out object ppDispatch);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int TranslateUrl(
                    [In, MarshalAs(UnmanagedType.U4)] int dwTranslate,
                    [In, MarshalAs(UnmanagedType.LPWStr)]
                            string strURLIn,
                    [MarshalAs(UnmanagedType.LPWStr)] out string pstrURLOut);

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
                [return: MarshalAs(UnmanagedType.I4)]
                int FilterDataObject(
                    [In] IntPtr pDO,
                    out IntPtr ppDORet);

            };
        }



    }



    /// <summary>
    /// Reads an element's border from computed styles once at construction. Each property change
    /// then appends a border declaration to the element and to every table, th and td inside it,
    /// and raises PropertyChanged.
    /// </summary>
    public class BorderManager
    {
        private readonly HtmlElement _element;
        private readonly HtmlObject _htmlObject;
        private Color _borderColor;
        private int _borderSize;
        private BorderType _borderType;

        internal BorderManager(HtmlObject htmlObject)
        {
            _htmlObject = htmlObject;
            _element = htmlObject.Element;
            ReadBorders();
        }

        public event EventHandler PropertyChanged;

        public int Size
        {
            get
            {
                return _borderSize;
            }
            // Each setter stores its own value and calls SetBorder with the other two current
            // values, so all three are written together.
            set
            {
                _borderSize = value;
                SetBorder(value, Type, Color);
            }
        }

        public BorderType Type
        {
            get
            {
                return _borderType;
            }
            set
            {
                _borderType = value;
                SetBorder(Size, value, Color);
            }
        }

        public Color Color
        {
            get
            {
                return _borderColor;
            }
            set
            {
                _borderColor = value;
                SetBorder(Size, Type, value);
            }
        }

        private void ReadBorders()
        {
            // Defaults before reading: 1 px for tables and 0 otherwise, black, solid. An exception
            // in the reads below leaves defaults for whatever was not reached yet.
            _borderSize = string.Compare(_element.TagName, "table", true) == 0 ? 1 : 0;
            _borderColor = Color.Black;
            _borderType = BorderType.Solid;

            // Read from computed styles
            try
            {
                string style = (string)_htmlObject.GetComputedStyle("borderWidth");
                // Takes the first run of digits, e.g. "2px" gives 2. If there are no digits,
                // TryParse still writes 0 to _borderSize, overriding the table default.
                int.TryParse(System.Text.RegularExpressions.Regex.Match(style, @"\d+").Value, out _borderSize);
                style = (string)_htmlObject.GetComputedStyle("borderColor");
                // FromHtml throws on a value it cannot parse, which skips the border style read by
                // way of the catch.
                _borderColor = ColorTranslator.FromHtml(style);
                style = (string)_htmlObject.GetComputedStyle("borderStyle");
                // A style of none forces size 0, so the next SetBorder call writes border:none.
                if (string.Compare(style, "none", true) == 0)
                {
                    _borderSize = 0;
                    _borderType = BorderType.Solid;
                }
                else
                {
                    // Ignores case but must match a BorderType member name; otherwise the parse
                    // throws and the type stays Solid.
                    _borderType = (BorderType)Enum.Parse(typeof(BorderType), style, true);
                }
            }
            catch
            {
            }
        }

        private void SetBorder(int size, BorderType type, Color color)
        {
            // Builds the declaration, e.g. size 2, Solid, Color.FromArgb(255, 0, 0) gives
            // ";border:2px solid #FF0000"; size 0 ignores type and color and gives ";border:none".
            // It is appended, not replaced, so the latest declaration in the style text wins.
            string style = size == 0 ? ";border:none" : string.Format(";border:{0}px {1} {2}", size, type.ToString().ToLower(), ColorTranslator.ToHtml(color));

            _element.Style += style;
            // All covers every descendant, so nested tables and cells get the border as well.
            foreach (HtmlElement element in _element.All)
            {
                // Apply the border to table, heading and cell elements only
                bool isDataItem = string.Compare(element.TagName, "table", true) == 0 || string.Compare(element.TagName, "th", true) == 0 || string.Compare(element.TagName, "td", true) == 0;
                if (isDataItem)
                {
                    element.Style += style;
                }
            }

            // Raised once per change, after the element and its cells are updated.
            OnPropertyChanged();
        }

        private void OnPropertyChanged()
        {
            if (PropertyChanged != null) PropertyChanged(this, EventArgs.Empty);
        }
    }


}
