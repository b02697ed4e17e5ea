using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// The comment pass between StripComments and RemoveSGMLComments, the hex converter, and the
    /// designer's splitter handler, which has nothing to do.
    /// </summary>
    public partial class Form1 : Form
    {
        /// <summary>
        /// Removes the "//" comments that start a line, which StripComments (it needs a space
        /// before them) leaves.
        /// </summary>
        private string RemoveComments(string text)
        {
            return Regex.Replace(text, @"^[ \t]*//[^\r\n]*", "", RegexOptions.Multiline);
        }

        /// <summary>
        /// Writes every character as an HTML hex entity, e.g. "A" gives "&amp;#x41;".
        /// </summary>
        private string Convert2ToHex(string text)
        {
            return string.Concat(text.Select(c => "&#x" + ((int)c).ToString("X") + ";"));
        }

        private void SplitContainer1_SplitterMoved(object sender, SplitterEventArgs e) { }
    }
}
