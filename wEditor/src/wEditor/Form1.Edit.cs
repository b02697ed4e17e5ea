using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ScintillaNET;
using wEditor.Extended;
using wEditor.Properties;

namespace wEditor
{
    /// <summary>
    /// The editing tools: snippets, the document inspector, dragging the insert buttons into the
    /// code, call tips and drawing over the editor.
    /// </summary>
    public partial class Form1 : Form
    {
        // Scintilla's HTML lexer styles for a JavaScript word and for PHP, which GetINFOABOUT
        // tells apart.
        private const int SCE_HJ_WORD = 46;
        private const int SCE_HPHP_DEFAULT = 118;

        /// <summary>
        /// Fills the snippet list with the saved snippets whose name or code contains filter.
        /// </summary>
        private void SnipsetLoad(string filter)
        {
            Snipsets store = Snipsets.Instance();
            store.Load();
            stringMan1.Items.Clear();
            foreach (Snipsets.Snipset snip in store.Filter(filter))
                stringMan1.Items.Add(new StringMan.ItPan(new Bitmap(Resources.clone), snip.Name, snip.Code) { lang = snip.Language });
        }

        private void SearchSnip_TextChanged(object sender, EventArgs e)
        {
            SnipsetLoad(SearchSnip.Text);
        }

        private void SniAdd_Click(object sender, EventArgs e)
        {
            insertSnipsetToolStripMenuItem_Click(sender, e);
        }

        /// <summary>
        /// Deletes the selected snippets from the store.
        /// </summary>
        private void SniRemove_Click(object sender, EventArgs e)
        {
            Snipsets store = Snipsets.Instance();
            store.Load();
            foreach (StringMan.ItPan item in stringMan1.SelectedItems)
                store.Items.RemoveAll(s => s.Code == item.ToStri && s.Name == item.Display);
            store.Save();
            SnipsetLoad(SearchSnip.Text);
        }

        /// <summary>
        /// Lists the names the document uses in the inspector, each once in order of appearance:
        /// variables ($name), declared functions, and the ids and classes of its tags.
        /// </summary>
        private void UPDATESMAN2()
        {
            stringMan2.Items.Clear();
            if (editor == null) return;
            MatchCollection names = Regex.Matches(editor.Text, @"(?<n>\$\w+)|\bfunction\s+(?<n>\w+)|\b(?:id|class)\s*=\s*[""'](?<n>[^""']+)", RegexOptions.IgnoreCase);
            foreach (string name in names.Cast<Match>().SelectMany(m => m.Groups["n"].Value.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)).Distinct())
                stringMan2.Items.Add(new StringMan.ItPan(new Bitmap(Resources.clone), new TsFile.Keywordo { Value = name }, name));
        }

        /// <summary>
        /// Pressing the left button on an insert button arms a drag of its snippet.
        /// </summary>
        private void Item_MouseDown(object sender, MouseEventArgs e)
        {
            DraggingFromGrid = e.Button == MouseButtons.Left;
            mDownPos = e.Location;
        }

        private void Item_MouseUp(object sender, MouseEventArgs e)
        {
            DraggingFromGrid = false;
        }

        /// <summary>
        /// Once the mouse has moved past the system drag distance, the button's snippet is dragged
        /// as text, so dropping it on the editor inserts it there.
        /// </summary>
        private void Item_MouseMove(object sender, MouseEventArgs e)
        {
            Size drag = SystemInformation.DragSize;
            if (!DraggingFromGrid || (Math.Abs(e.X - mDownPos.X) < drag.Width && Math.Abs(e.Y - mDownPos.Y) < drag.Height)) return;
            DraggingFromGrid = false;
            ToolStripItem item = (ToolStripItem)sender;
            if (typeof(SHTML).GetField(item.Name) == null) return;
            item.DoDragDrop(new SHTML().GetTAG(item.Name, ""), DragDropEffects.Copy);
        }

        /// <summary>
        /// Typing "(" after a known function in a JavaScript or PHP tab shows its signature as a
        /// call tip. Returns the tip shown, "" when none.
        /// </summary>
        private string ShowCallTip(Scintilla textArea)
        {
            int style = textArea.Lexer == Lexer.Cpp ? SCE_HJ_WORD : textArea.Lexer == Lexer.PhpScript ? SCE_HPHP_DEFAULT : -1;
            if (style < 0) return "";
            int pos = textArea.CurrentPosition;
            string word = Regex.Match(textArea.GetTextRange(0, pos), @"(\w+)\s*$").Groups[1].Value;
            string tip = word == "" ? "" : GetINFOABOUT(word, style);
            if (tip != "") textArea.CallTipShow(pos, tip);
            return tip;
        }

        private void Editor_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '(') ShowCallTip((Scintilla)sender);
        }

        /// <summary>
        /// Hooks the drawing surface: the editor panel, where the strokes are drawn over a picture
        /// of the editor while drawing is on.
        /// </summary>
        private void InitDraw()
        {
            PanelEditor.Paint += PanelEditor_Paint;
            PanelEditor.MouseDown += PanelEditor_MouseDown;
            PanelEditor.MouseMove += PanelEditor_MouseMove;
            ColorAlpha.BackColor = color;
            SpinColor.Text = ColorTranslator.ToHtml(color);
        }

        /// <summary>
        /// Picks the pen colour and turns drawing on: the editor is replaced by a picture of
        /// itself that the mouse draws on, until the drawing is cleared (LoseBtn).
        /// </summary>
        private void SpinColor_Click(object sender, EventArgs e)
        {
            if (editor == null || colorDialog1.ShowDialog() != DialogResult.OK) return;
            color = colorDialog1.Color;
            penna.Color = color;
            ColorAlpha.BackColor = color;
            SpinColor.Text = ColorTranslator.ToHtml(color);
            if (!SNOW)
            {
                Bitmap picture = new Bitmap(PanelEditor.ClientSize.Width, PanelEditor.ClientSize.Height);
                editor.DrawToBitmap(picture, new Rectangle(editor.Location, editor.Size));
                PanelEditor.BackgroundImage = picture;
                editor.Hide();
                CleanDrawING();
                colors.Clear();
                SNOW = true;
            }
            LoseBtn.Enabled = true;
        }

        private void PanelEditor_MouseDown(object sender, MouseEventArgs e)
        {
            if (!SNOW || e.Button != MouseButtons.Left) return;
            Plist.Add(new List<PointF> { e.Location });
            colors.Add(color);
        }

        private void PanelEditor_MouseMove(object sender, MouseEventArgs e)
        {
            if (!SNOW || e.Button != MouseButtons.Left || colors.Count == 0) return;
            Plist.Last().Add(e.Location);
            PanelEditor.Invalidate();
        }

        /// <summary>
        /// Draws each stroke in its colour. After LoseBtn the strokes are dropped and the editor
        /// comes back.
        /// </summary>
        private void PanelEditor_Paint(object sender, PaintEventArgs e)
        {
            if (Losing)
            {
                CleanDrawING();
                colors.Clear();
                SNOW = false;
                PanelEditor.BackgroundImage = null;
                if (editor != null) editor.Show();
                return;
            }
            for (int i = 0; i < colors.Count; i++)
            {
                if (Plist[i + 1].Count < 2) continue;
                using (Pen pen = new Pen(colors[i], penna.Width))
                    e.Graphics.DrawLines(pen, Plist[i + 1].ToArray());
            }
        }
    }
}
