using wEditor.Extended;

namespace ScintillaNET
{
    /// <summary>
    /// The editor's own additions to the code editor control: the tab that owns it and the
    /// one-step insertions the HTML helpers use.
    /// </summary>
    public partial class Scintilla
    {
        /// <summary>
        /// The tab that owns this editor; set by the TsFile that creates it.
        /// </summary>
        public TsFile TsFile { get; internal set; }

        /// <summary>
        /// Wraps the selection in &lt;tag&gt;...&lt;/tag&gt;; with no selection the pair is inserted
        /// and the caret is put between the two tags.
        /// </summary>
        public void WrapTag(string tag)
        {
            string selected = SelectedText;
            int start = SelectionStart;
            ReplaceSelectionACTION("<" + tag + ">" + selected + "</" + tag + ">");
            if (selected == "") GotoPosition(start + tag.Length + 2);
        }

        /// <summary>
        /// Replaces the selection (or inserts at the caret) as one undo action.
        /// </summary>
        public void ReplaceSelectionACTION(string text)
        {
            BeginUndoAction();
            ReplaceSelection(text);
            EndUndoAction();
        }

        /// <summary>
        /// Inserts at the caret and moves the caret to the end of the inserted text.
        /// </summary>
        public void InsertTextANDGO(string text)
        {
            int pos = CurrentPosition;
            InsertText(pos, text);
            GotoPosition(pos + text.Length);
        }
    }
}
