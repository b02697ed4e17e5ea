// Stand-in for the ScintillaNET editor control (ScintillaNET.Scintilla), written from what wEditor
// calls. The native Scintilla editor is replaced by a Windows Forms TextBox hosted inside the
// control. The control keeps the document text itself, with its line ends as they are, and shows
// it in the text box with every line end written CR LF (the form a text box handles on Windows and
// on Mono); positions are mapped between the two. It offers text, lines, selection, target,
// undo/redo with undo grouping, a save point, annotations kept as data, call tips
// as a tooltip, and zoom. Syntax colouring is rendering and is not rebuilt (Lexer is kept as data).
// Positions are character positions, as in ScintillaNET 3. The project's own additions (TsFile,
// WrapTag, ...) live in a partial class in the wEditor folder.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace ScintillaNET
{
    /// <summary>The lexers the editor sets by file type; colouring itself is not done here.</summary>
    public enum Lexer
    {
        Container,
        Cpp,
        Html,
        Css,
        PhpScript
    }

    public partial class Scintilla : Control
    {
        private const int SCI_ZOOMIN = 2333;
        private const int SCI_ZOOMOUT = 2334;
        private const float BaseFontSize = 10f;
        private static readonly Regex LineEnd = new Regex("\r\n|\r|\n");

        private readonly EditBox box = new EditBox();
        private readonly ToolTip callTip = new ToolTip();
        private readonly Stack<string> undo = new Stack<string>();
        private readonly Stack<string> redo = new Stack<string>();
        private readonly Dictionary<int, string> annotations = new Dictionary<int, string>();
        private readonly LineCollection lines;

        private string text = "";          // the document
        private string boxText = "";       // the text box's text as last seen (line ends CR LF)
        private List<int> lineStarts;      // document line starts, rebuilt after each change
        private List<int> boxLineStarts;   // the same lines' starts in the text box
        private bool applying;             // the control itself is changing the text box
        private int anchor, caret;         // selection direction, as last set through the API
        private int undoGroup;             // nesting depth of BeginUndoAction
        private bool groupRecorded;        // the open group has already saved its starting text
        private bool typingRun;            // consecutive keystrokes are undone together
        private int runKind, runPos;       // the run inserts (1) or deletes (2), next at runPos
        private bool restoring;            // Undo/Redo is putting back a saved text
        private int savePoint;             // undo depth at the last SetSavePoint
        private bool modified;
        private int zoom;

        public event EventHandler<EventArgs> SavePointLeft;
        public event EventHandler<EventArgs> SavePointReached;

        public Scintilla()
        {
            lines = new LineCollection(this);
            box.Owner = this;
            box.Multiline = true;
            box.AcceptsReturn = true;
            box.AcceptsTab = true;
            box.WordWrap = false;
            box.HideSelection = false;
            box.MaxLength = int.MaxValue;
            box.ScrollBars = ScrollBars.Both;
            box.BorderStyle = BorderStyle.None;
            box.Font = new Font(FontFamily.GenericMonospace, BaseFontSize);
            box.TextChanged += BoxTextChanged;
            box.KeyDown += (s, e) => OnKeyDown(e);
            box.KeyPress += (s, e) => OnKeyPress(e);
            box.KeyUp += (s, e) => OnKeyUp(e);
            box.PreviewKeyDown += (s, e) => OnPreviewKeyDown(e);
            box.MouseDown += (s, e) => { typingRun = false; OnMouseDown(e); };
            box.MouseUp += (s, e) => OnMouseUp(e);
            box.MouseClick += (s, e) => OnMouseClick(e);
            box.MouseDoubleClick += (s, e) => OnMouseDoubleClick(e);
            box.Click += (s, e) => OnClick(e);
            box.DoubleClick += (s, e) => OnDoubleClick(e);
            box.GotFocus += (s, e) => OnGotFocus(e);
            box.LostFocus += (s, e) => { typingRun = false; OnLostFocus(e); };
            // Text dropped on the editor is inserted where it is dropped, as one undo step.
            box.AllowDrop = true;
            box.DragEnter += (s, e) => e.Effect = e.Data.GetDataPresent(DataFormats.Text) ? DragDropEffects.Copy : DragDropEffects.None;
            box.DragDrop += (s, e) =>
            {
                int at = FromBox(box.GetCharIndexFromPosition(box.PointToClient(new Point(e.X, e.Y))));
                InsertText(at, LineEnd.Replace((string)e.Data.GetData(DataFormats.Text), Eol));
            };
            Controls.Add(box);
        }

        #region Text and lines

        public override string Text
        {
            get { return text; }
            set
            {
                // Undoable like any other change; the caret goes back to the start of the document.
                Change(() => PutChanged(value ?? ""));
                SetSel(0, 0);
            }
        }

        public int TextLength
        {
            get { return text.Length; }
        }

        public string GetTextRange(int position, int length)
        {
            position = Clamp(position, 0, text.Length);
            length = Clamp(length, 0, text.Length - position);
            return text.Substring(position, length);
        }

        public LineCollection Lines
        {
            get { return lines; }
        }

        public int LineFromPosition(int position)
        {
            int i = LineStarts.BinarySearch(Clamp(position, 0, text.Length));
            return i >= 0 ? i : ~i - 1;
        }

        public Lexer Lexer { get; set; }

        // Columns a tab advances when indentation is measured or written (Scintilla's default).
        internal int TabWidth { get; set; } = 8;

        // Written indentation uses tabs, then spaces for the rest (Scintilla's default).
        internal bool UseTabs { get; set; } = true;

        internal List<int> LineStarts
        {
            get
            {
                if (lineStarts != null) return lineStarts;
                lineStarts = new List<int> { 0 };
                boxLineStarts = new List<int> { 0 };
                int shift = 0;   // one-character line ends above, each one character longer in the box
                for (int i = 0; i < text.Length; i++)
                {
                    char c = text[i];
                    if (c != '\r' && c != '\n') continue;
                    if (c == '\r' && i + 1 < text.Length && text[i + 1] == '\n') i++;
                    else shift++;
                    lineStarts.Add(i + 1);
                    boxLineStarts.Add(i + 1 + shift);
                }
                return lineStarts;
            }
        }

        // The line end a typed or pasted line break gets: the document's first, else the system's.
        private string Eol
        {
            get
            {
                Match m = LineEnd.Match(text);
                return m.Success ? m.Value : Environment.NewLine;
            }
        }

        // The text with every line end written CR LF.
        private static string BoxForm(string value)
        {
            StringBuilder form = null;
            for (int i = 0; i < value.Length; i++)
            {
                char c = value[i];
                bool crlf = c == '\r' && i + 1 < value.Length && value[i + 1] == '\n';
                if (form == null && (c == '\r' || c == '\n') && !crlf)
                    form = new StringBuilder(value, 0, i, value.Length + 64);
                if (crlf) i++;
                if (form == null) continue;
                if (c == '\r' || c == '\n') form.Append("\r\n");
                else form.Append(c);
            }
            return form == null ? value : form.ToString();
        }

        private int ToBox(int position)
        {
            position = Clamp(position, 0, text.Length);
            int line = LineFromPosition(position);
            return boxLineStarts[line] + position - lineStarts[line];
        }

        private int FromBox(int position)
        {
            List<int> starts = LineStarts;
            int line = boxLineStarts.BinarySearch(Math.Max(0, position));
            if (line < 0) line = ~line - 1;
            // Inside a CR LF that stands for a one-character line end, the position is before it.
            int last = line + 1 < starts.Count ? starts[line + 1] - 1 : text.Length;
            return Math.Min(starts[line] + position - boxLineStarts[line], last);
        }

        #endregion

        #region Selection and caret

        public int SelectionStart
        {
            get { return FromBox(box.SelectionStart); }
            set { SetSel(value, Math.Max(value, SelectionEnd)); }
        }

        public int SelectionEnd
        {
            get { return FromBox(box.SelectionStart + box.SelectedText.Length); }
            set { SetSel(Math.Min(SelectionStart, value), value); }
        }

        public string SelectedText
        {
            get
            {
                int start = SelectionStart;
                return text.Substring(start, SelectionEnd - start);
            }
        }

        public int CurrentPosition
        {
            get { SyncDirection(); return caret; }
            set { SyncDirection(); SetSel(anchor, value); }
        }

        public int CurrentLine
        {
            get { return LineFromPosition(CurrentPosition); }
        }

        /// <summary>Selects from anchor to caret. A negative caret means the end of the document; a
        /// negative anchor means no selection, at the caret.</summary>
        public void SetSel(int anchorPos, int currentPos)
        {
            if (currentPos < 0) currentPos = text.Length;
            if (anchorPos < 0) anchorPos = currentPos;
            anchor = Clamp(anchorPos, 0, text.Length);
            caret = Clamp(currentPos, 0, text.Length);
            int start = ToBox(Math.Min(anchor, caret));
            // Mono's TextBox keeps a stale length across Select calls, so it is cleared first.
            box.SelectionLength = 0;
            box.Select(start, ToBox(Math.Max(anchor, caret)) - start);
            box.ScrollToCaret();
        }

        public void SetSelection(int caret, int anchor)
        {
            SetSel(anchor, caret);
        }

        /// <summary>The text box shows one selection, so the added selection becomes the shown one.</summary>
        public void AddSelection(int caret, int anchor)
        {
            SetSel(anchor, caret);
        }

        public void GotoPosition(int position)
        {
            SetSel(position, position);
        }

        public void SelectAll()
        {
            SetSel(0, text.Length);
        }

        private void SyncDirection()
        {
            // When the user has moved the selection, its direction is unknown: the caret is put at its end.
            int start = SelectionStart, end = SelectionEnd;
            if (Math.Min(anchor, caret) != start || Math.Max(anchor, caret) != end)
            {
                anchor = start;
                caret = end;
            }
        }

        #endregion

        #region Editing

        public void ReplaceSelection(string text)
        {
            int start = SelectionStart;
            text = text ?? "";
            ReplaceRange(start, SelectionEnd, text);
            GotoPosition(start + text.Length);
        }

        public int TargetStart { get; set; }

        public int TargetEnd { get; set; }

        public void SetTargetRange(int start, int end)
        {
            TargetStart = start;
            TargetEnd = end;
        }

        /// <summary>Replaces the target; the target then spans the new text. Returns its length.</summary>
        public int ReplaceTarget(string text)
        {
            text = text ?? "";
            int start = Clamp(Math.Min(TargetStart, TargetEnd), 0, this.text.Length);
            int end = Clamp(Math.Max(TargetStart, TargetEnd), 0, this.text.Length);
            ReplaceRange(start, end, text);
            SetTargetRange(start, start + text.Length);
            return text.Length;
        }

        /// <summary>Inserts at the position (the caret when negative); the caret does not move with it.</summary>
        public void InsertText(int position, string text)
        {
            if (position < 0) position = CurrentPosition;
            ReplaceRange(Clamp(position, 0, this.text.Length), Clamp(position, 0, this.text.Length), text ?? "");
        }

        public void Copy()
        {
            string selected = SelectedText;
            if (selected.Length > 0) Clipboard.SetText(selected);
        }

        public void Cut()
        {
            if (SelectedText.Length == 0) return;
            Copy();
            ReplaceSelection("");
        }

        /// <summary>Pastes the clipboard text, its line ends turned into the document's.</summary>
        public void Paste()
        {
            if (!Clipboard.ContainsText()) return;
            ReplaceSelection(LineEnd.Replace(Clipboard.GetText(), Eol));
        }

        // Replaces start..end as one undo step.
        internal void ReplaceRange(int start, int end, string value)
        {
            Change(() => Put(start, end, value));
        }

        // Runs one change through the API as a single undo step.
        private void Change(Action action)
        {
            BeginUndoAction();
            try { action(); }
            finally { EndUndoAction(); }
        }

        // Replaces start..end of the document, and the same lines in the text box. Only the part
        // that really changes is touched there, by deleting, then inserting (Mono's TextBox can
        // fail when both happen at once). When the change splits or joins a CR LF, or the box
        // still does not show the document, the box's whole text is set instead.
        private void Put(int start, int end, string value)
        {
            if (start == end && value.Length == 0) return;
            string changed = text.Substring(0, start) + value + text.Substring(end);
            string shown = BoxForm(changed);
            int head, tail;
            Differ(text.Substring(start, end - start), value, out head, out tail);
            string middle = value.Substring(head, value.Length - tail - head);
            int from = start + head, to = end - tail;
            int boxStart = ToBox(from), boxEnd = ToBox(to);
            bool seam = CrLfAt(text, from) || CrLfAt(text, to) || CrLfAt(changed, from) || CrLfAt(changed, from + middle.Length);
            applying = true;
            try
            {
                if (!seam)
                {
                    try
                    {
                        box.SelectionLength = 0;
                        box.Select(boxStart, boxEnd - boxStart);
                        if (boxEnd > boxStart) box.SelectedText = "";
                        if (middle.Length > 0) box.SelectedText = BoxForm(middle);
                    }
                    catch (Exception) { seam = true; }
                }
                if (seam || box.Text != shown)
                {
                    // Mono's TextBox fails on a whole new text while a selection lies beyond it.
                    box.SelectionLength = 0;
                    box.Select(0, 0);
                    box.Text = shown;
                    box.Select(ToBoxIn(changed, from + middle.Length), 0);
                }
                boxText = shown;
            }
            finally { applying = false; }
            SetDocument(changed);
        }

        // Whether a CR LF pair straddles the position.
        private static bool CrLfAt(string value, int position)
        {
            return position > 0 && position < value.Length && value[position - 1] == '\r' && value[position] == '\n';
        }

        // A change typed or pasted by the user into the text box: the part that differs is
        // carried into the document, with typed line breaks as the document's line ends.
        private void BoxTextChanged(object sender, EventArgs e)
        {
            if (applying) return;
            string now = box.Text;
            int prefix, suffix;
            Differ(boxText, now, out prefix, out suffix);
            int start = FromBox(prefix), end = Math.Max(start, FromBox(boxText.Length - suffix));
            string typed = LineEnd.Replace(now.Substring(prefix, now.Length - suffix - prefix), Eol);
            string changed = text.Substring(0, start) + typed + text.Substring(end);
            // Keystrokes join one undo step while they keep inserting, or deleting, at one place.
            int kind = start == end ? 1 : typed.Length == 0 ? 2 : 0;
            if (kind == 0 || kind != runKind || (kind == 1 ? start != runPos : end != runPos && start != runPos))
                typingRun = false;
            runKind = kind;
            runPos = kind == 1 ? start + typed.Length : start;
            boxText = now;
            if (BoxForm(changed) != now)
            {
                // The box got a line break in another form: it is shown as CR LF like the rest.
                applying = true;
                try
                {
                    boxText = BoxForm(changed);
                    box.Text = boxText;
                    box.Select(ToBoxIn(changed, start + typed.Length), 0);
                }
                finally { applying = false; }
            }
            SetDocument(changed);
        }

        private static int ToBoxIn(string document, int position)
        {
            return BoxForm(document.Substring(0, position)).Length;
        }

        private void SetDocument(string changed)
        {
            string before = text;
            text = changed;
            lineStarts = null;
            if (!restoring) Record(before);
            CheckSavePoint();
            OnTextChanged(EventArgs.Empty);
        }

        private static void Differ(string a, string b, out int prefix, out int suffix)
        {
            int max = Math.Min(a.Length, b.Length);
            prefix = 0;
            while (prefix < max && a[prefix] == b[prefix]) prefix++;
            suffix = 0;
            while (suffix < max - prefix && a[a.Length - 1 - suffix] == b[b.Length - 1 - suffix]) suffix++;
        }

        // Turns the document into target by replacing only the part that differs, so the view
        // stays where it is. Returns the end of the replaced part in target.
        private int PutChanged(string target)
        {
            int prefix, suffix;
            Differ(text, target, out prefix, out suffix);
            Put(prefix, text.Length - suffix, target.Substring(prefix, target.Length - suffix - prefix));
            return target.Length - suffix;
        }

        #endregion

        #region Undo, redo and save point

        public void BeginUndoAction()
        {
            if (undoGroup++ == 0) groupRecorded = false;
        }

        public void EndUndoAction()
        {
            if (undoGroup > 0) undoGroup--;
        }

        public void Undo()
        {
            if (undo.Count == 0) return;
            redo.Push(text);
            Restore(undo.Pop());
        }

        public void Redo()
        {
            if (redo.Count == 0) return;
            undo.Push(text);
            Restore(redo.Pop());
        }

        public void EmptyUndoBuffer()
        {
            undo.Clear();
            redo.Clear();
            typingRun = false;
            savePoint = 0;
            CheckSavePoint();
        }

        /// <summary>Marks the current state as saved: SavePointLeft comes when the text moves away from it.</summary>
        public void SetSavePoint()
        {
            savePoint = undo.Count;
            typingRun = false;
            CheckSavePoint();
        }

        // Saves the text as it was before a change, once per undo group or run of keystrokes.
        private void Record(string before)
        {
            if (undoGroup > 0)
            {
                typingRun = false;
                if (groupRecorded) return;
                groupRecorded = true;
            }
            else
            {
                if (typingRun) return;
                typingRun = true;
            }
            // A save point on the discarded redo side can no longer be reached.
            if (savePoint > undo.Count) savePoint = -1;
            undo.Push(before);
            redo.Clear();
        }

        // Puts back a saved text, with the caret at the end of the part that changed.
        private void Restore(string target)
        {
            restoring = true;
            int end;
            try { end = PutChanged(target); }
            finally { restoring = false; }
            typingRun = false;
            GotoPosition(end);
            CheckSavePoint();
        }

        private void CheckSavePoint()
        {
            bool now = undo.Count != savePoint;
            if (now == modified) return;
            modified = now;
            EventHandler<EventArgs> handler = now ? SavePointLeft : SavePointReached;
            if (handler != null) handler(this, EventArgs.Empty);
        }

        #endregion

        #region Annotations, indicators, call tips

        public void AnnotationClearAll()
        {
            annotations.Clear();
        }

        internal string GetAnnotation(int line)
        {
            string value;
            return annotations.TryGetValue(line, out value) ? value : null;
        }

        internal void SetAnnotation(int line, string value)
        {
            if (string.IsNullOrEmpty(value)) annotations.Remove(line);
            else annotations[line] = value;
        }

        /// <summary>Indicators are drawn decorations; none is drawn or filled here, so there is
        /// nothing to clear.</summary>
        public void IndicatorClearRange(int position, int length)
        {
        }

        /// <summary>Shows the text in a tooltip under the given position.</summary>
        public void CallTipShow(int position, string definition)
        {
            Point p = box.GetPositionFromCharIndex(Math.Max(0, Math.Min(ToBox(position), boxText.Length - 1)));
            callTip.Show(definition ?? "", box, p.X, p.Y + box.Font.Height + 2);
        }

        #endregion

        #region Zoom and messages

        /// <summary>Points added to the base font size, from -10 to 20.</summary>
        public int Zoom
        {
            get { return zoom; }
            set
            {
                zoom = Clamp(value, -10, 20);
                box.Font = new Font(box.Font.FontFamily, Math.Max(2f, BaseFontSize + zoom));
            }
        }

        public void ZoomIn()
        {
            Zoom = zoom + 1;
        }

        public void ZoomOut()
        {
            Zoom = zoom - 1;
        }

        /// <summary>Acts on the Scintilla messages the editor sends (SCI_ZOOMIN, SCI_ZOOMOUT).</summary>
        public IntPtr DirectMessage(int msg)
        {
            switch (msg)
            {
                case SCI_ZOOMIN: ZoomIn(); break;
                case SCI_ZOOMOUT: ZoomOut(); break;
            }
            return IntPtr.Zero;
        }

        #endregion

        #region Control plumbing

        public override bool Focused
        {
            get { return box.Focused; }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            if (!box.Focused) box.Focus();
            base.OnGotFocus(e);
        }

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            box.ContextMenuStrip = ContextMenuStrip;
            base.OnContextMenuStripChanged(e);
        }

        // The text box fills the control (set here: Mono's docking can leave it at one line high
        // when the control is sized before it is shown).
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            box.Bounds = ClientRectangle;
        }

        protected override void OnClientSizeChanged(EventArgs e)
        {
            base.OnClientSizeChanged(e);
            box.Bounds = ClientRectangle;
        }

        protected override Size DefaultSize
        {
            get { return new Size(200, 100); }
        }

        // The text box, with the editing keys the form leaves unused acting on the document (the
        // text box's own undo, clipboard and select-all would bypass it).
        private class EditBox : TextBox
        {
            internal Scintilla Owner;

            protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
            {
                switch (keyData)
                {
                    case Keys.Control | Keys.Z: Owner.Undo(); return true;
                    case Keys.Control | Keys.Y: Owner.Redo(); return true;
                    case Keys.Control | Keys.X: Owner.Cut(); return true;
                    case Keys.Control | Keys.C: Owner.Copy(); return true;
                    case Keys.Control | Keys.V: Owner.Paste(); return true;
                    case Keys.Control | Keys.A: Owner.SelectAll(); return true;
                }
                return base.ProcessCmdKey(ref msg, keyData);
            }
        }

        internal static int Clamp(int value, int min, int max)
        {
            return value < min ? min : (value > max ? max : value);
        }

        #endregion
    }
}
