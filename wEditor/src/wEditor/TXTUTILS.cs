using System.Drawing;
using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// Small text helpers shared by the toolbar commands.
    /// </summary>
    internal static class TXTUTILS
    {
        /// <summary>
        /// Shows a modal box with a caption and a prefilled text field. Returns OK or Cancel, and
        /// the typed text in value (the initial text when cancelled).
        /// </summary>
        public static DialogResult PromptText(string title, string initial, out string value)
        {
            using (Form prompt = new Form())
            {
                TextBox box = new TextBox { Text = initial, Dock = DockStyle.Top };
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(140, 30) };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(220, 30) };
                prompt.Text = title;
                prompt.ClientSize = new Size(300, 60);
                prompt.FormBorderStyle = FormBorderStyle.FixedDialog;
                prompt.StartPosition = FormStartPosition.CenterParent;
                prompt.MinimizeBox = prompt.MaximizeBox = false;
                prompt.Controls.AddRange(new Control[] { box, ok, cancel });
                prompt.AcceptButton = ok;
                prompt.CancelButton = cancel;
                DialogResult result = prompt.ShowDialog();
                value = result == DialogResult.OK ? box.Text : initial;
                return result;
            }
        }
    }
}
