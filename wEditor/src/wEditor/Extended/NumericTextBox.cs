/*
 * A TextBox that filters typed characters to number input and offers a helper that pads short text
 * with zeros. OnKeyPress drops any key outside the allowed set, and OnTextChanged appends zeros
 * while the text is shorter than MinLenght.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace wEditor.Extended
{
    public partial class NumericTextBox : TextBox
    {
        public NumericTextBox()
        {
            InitializeComponent();
            MinLenght = 2;
        }
        /// <summary>
        /// Minimum text length that OnTextChanged pads up to; the constructor sets it to 2.
        /// </summary>
        public int MinLenght { get; set; }
        public bool AllowSpace { get; set; }
        protected  void OnTextChanged(object sender, EventArgs e)
        {
            // Each call appends a single "0", then puts the caret just before it. With MinLenght
            // 2, "5" becomes "50" with the caret between 5 and 0.
            if (Text.Length < MinLenght)
            {
                Text += "0";
                this.Select(Text.Length-1, 0);
            }
        }

        /// <summary>
        /// Setting Handled discards the key. A minus passes only with the caret at position 0, and
        /// a dot only while the text has none, so typing '.' into "3.1" does nothing.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!(
                (char.IsDigit(e.KeyChar))
                ||
                (e.KeyChar == '-' && SelectionStart == 0) 
                ||
                (e.KeyChar == (char)Keys.Back) 
                ||
                (e.KeyChar == (char)Keys.Enter)
                ||
                (AllowSpace && e.KeyChar == (char)Keys.Space) 
                ||
                (e.KeyChar == '.' && this.Text.IndexOf('.') == -1)
                )) e.Handled = true;
        }
   
    }
}
