using System.Windows.Forms;
using wEditor.Extended;

namespace wEditor
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Opens a text cell of the database helper's grid in a DATABASE tab; the tab keeps the
        /// cell's column and row for SaveCELL.
        /// </summary>
        internal void EditCELL(int rowIndex, int columnIndex, Database.SqlColum column, string value)
        {
            TsFile tab = new TsFile("", false, "", column.NAME + " (row " + (rowIndex + 1) + ")", 0, "", "", "", value);
            tab.Filemode = TsFile.eFileMode.DATABASE;
            tab.Tag = new[] { columnIndex, rowIndex };
            OpenTab(tab);
        }

        /// <summary>
        /// Writes a DATABASE tab's text back to its cell through the database helper.
        /// </summary>
        private void SaveCELL(TsFile tab)
        {
            int[] cell = (int[])tab.Tag;
            dbHelper.UpdateCELL(cell[0], cell[1], tab.Editor.Text);
            tab.Saved = true;
        }
    }
}
