using System;
using System.Linq;
using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// The HTML composer's side of the form: the toolbar and property grid follow the element
    /// under the composer's caret, and DATABASE tabs keep code and composer in step.
    /// </summary>
    public partial class Form1 : Form
    {
        /// <summary>
        /// The attributes the per-tag toolbar offers for a tag that GenerateTOOLSHTML made a
        /// toolbar for; none for other tags.
        /// </summary>
        internal static string[] TagAttributes(string tag)
        {
            switch (tag.ToUpperInvariant())
            {
                case "IMG": return "SRC|TITLE|ALT|ID|CLASS".Split('|');
                case "A": return "HREF|TITLE|TARGET|ID|CLASS".Split('|');
                case "TEXTAREA": return "NAME|ROWS|COLS|ID|CLASS".Split('|');
                case "BUTTON":
                case "INPUT": return "NAME|TYPE|VALUE|ID|CLASS".Split('|');
                case "DIV":
                case "P": return "ID|CLASS|TITLE".Split('|');
                default: return new string[0];
            }
        }

        /// <summary>
        /// The composer's selection moved: the style buttons show the state at the caret, the
        /// element's toolbar and property grid show it, and a DATABASE tab takes the composer's
        /// HTML while the composer has the focus.
        /// </summary>
        private void HtmlEditor1_UpdateUI(object sender, EventArgs e)
        {
            EB.Checked = htmlEditor1.QueryState(HtmlAction.Bold);
            EI.Checked = htmlEditor1.QueryState(HtmlAction.italic);
            EUN.Checked = htmlEditor1.QueryState(HtmlAction.underline);
            TL.Checked = htmlEditor1.QueryState(HtmlAction.justifyLeft);
            TC.Checked = htmlEditor1.QueryState(HtmlAction.justifyCenter);
            TR.Checked = htmlEditor1.QueryState(HtmlAction.justifyRight);
            TJ.Checked = htmlEditor1.QueryState(HtmlAction.justifyFull);

            HtmlElement element = htmlEditor1.ActiveElement;
            string tag = element == null || element.TagName == "BODY" ? "" : element.TagName;
            foreach (ToolStrip bar in splitContainer2.Panel2.Controls.OfType<ToolStrip>().Where(b => b.Tag is string).ToList())
            {
                bar.Items.Clear();
                if ((string)bar.Tag != tag)
                {
                    bar.Hide();
                    continue;
                }
                foreach (string att in TagAttributes(tag))
                {
                    bar.Items.Add(new ToolStripLabel(att));
                    ToolStripTextBox box = new ToolStripTextBox { Tag = att, Text = element.GetAttribute(att) };
                    box.TextChanged += Item_TextChanged;
                    bar.Items.Add(box);
                }
                bar.Show();
            }
            propertyGridHTML.SelectedObject = tag == "" ? null : ComposerObject(element);

            if (htmlEditor1.ContainsFocus) xReSync(true);
        }

        /// <summary>
        /// What the property grid shows for an element: the wrapper of its kind, else its tag and
        /// attributes.
        /// </summary>
        private object ComposerObject(HtmlElement element)
        {
            switch (element.TagName)
            {
                case "IMG": return new HtmlImage(element, htmlEditor1);
                case "TABLE": return new HtmlTable(element, htmlEditor1);
                case "A": return new HtmlHyperlink(element, htmlEditor1);
                case "ABBR": return new HtmlAbbreviation(element, htmlEditor1);
                default: return new IVHTMLELEMENT(element);
            }
        }

        /// <summary> The code of a tab changed: the composer follows while the code has the focus. </summary>
        private void Editor_TextChanged(object sender, EventArgs e)
        {
            if (editor != null) ReSync(false);
        }
    }
}
