/*
 * A text box whose frame can be drawn in a chosen colour on Windows. Setting BorderColor calls
 * RedrawWindow. After the base handles message 0x0085, WndProc draws a one-pixel rectangle over
 * the window's outer edge using a device context from GetWindowDC. The colour goes back to black
 * on every text change.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace wEditor.Extended
{
    class TextBox2 : TextBox
    {
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern IntPtr GetWindowDC(IntPtr hWnd);
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern bool RedrawWindow(IntPtr hWnd, IntPtr lprc, IntPtr hrgn, uint flags);
        // The frame is painted through user32, which only Windows has; elsewhere the text box
        // keeps its own frame.
        private static readonly bool windows = Environment.OSVersion.Platform == PlatformID.Win32NT;
        #region $Color variables$
        private Color StartColor { get { return borderColor; } }
        public Color BorderColor
        {
            get { return borderColor; }
            set
            {
                this.borderColor = value;
                // Redraws the window so that WndProc paints the frame in the new colour straight
                // away.
                if (windows) RedrawWindow(this.Handle, IntPtr.Zero, IntPtr.Zero, 0x0001 | 0x0100 | 0x0400);
            }
        }
        Color borderColor = Color.Black;
        #endregion Color variables

        #region $Constructor$
        public TextBox2()
            : base()
        {
            // Keeps the inherited font family but sets its size to 10 points.
            this.Font = new System.Drawing.Font(this.Font.FontFamily.Name, 10f);
        }
        #endregion ( Constructor )

        protected override void OnTextChanged(EventArgs e)
        {
            // This writes the field, not the property, so no redraw is requested. A custom colour
            // lasts only until the next text change, and black shows the next time the frame is
            // painted.
            borderColor = Color.Black;
            base.OnTextChanged(e);
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            // The border is drawn only for Fixed3D text boxes with a non-transparent colour. It is
            // drawn after the base handling so that it lands on top.
            if (windows && m.Msg == 0x0085
                && BorderColor != Color.Transparent
                    && this.BorderStyle == BorderStyle.Fixed3D)
                if (BorderColor != Color.Transparent)
                {
                    // The window DC covers the frame, so the rectangle from 0,0 to Width-1,
                    // Height-1 traces the outermost pixels. The DC is released only after the
                    // Graphics object is disposed.
                    IntPtr hDC = GetWindowDC(this.Handle);
                    using (Graphics g = Graphics.FromHdc(hDC))
                        using (Pen pen = new Pen(BorderColor))
                            g.DrawRectangle(pen, new Rectangle(0, 0, Width - 1, Height - 1));
                    ReleaseDC(this.Handle, hDC);
                }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // A resize redraws the window so the border follows the new size.
            if (windows) RedrawWindow(this.Handle, IntPtr.Zero, IntPtr.Zero, 0x0001 | 0x0100 | 0x0400);
        }

    }
}
