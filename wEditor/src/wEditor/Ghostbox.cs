using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// Quick-search box of the main toolbar; remembers the searched terms in its drop-down.
    /// </summary>
    public class Ghostbox : ToolStripComboBox
    {
        public void AddToMat(string term)
        {
            if (!string.IsNullOrEmpty(term) && !Items.Contains(term)) Items.Insert(0, term);
        }
    }

    /// <summary>
    /// Find / Replace input that keeps its earlier terms in the drop-down, without duplicates.
    /// </summary>
    public class GhostNormbox : ComboBox
    {
        public void AddToMat(string term)
        {
            if (!string.IsNullOrEmpty(term) && !Items.Contains(term)) Items.Insert(0, term);
        }
    }
}
