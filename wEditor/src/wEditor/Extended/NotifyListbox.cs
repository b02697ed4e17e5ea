using System.Drawing;
using System.Windows.Forms;

namespace wEditor.Extended
{
    /// <summary>
    /// The notification list: each Form1.NotifyMessage is drawn with a colour mark for its level.
    /// </summary>
    public class NotifyListbox : ListBox
    {
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0 && e.Index < Items.Count)
            {
                object item = Items[e.Index];
                Form1.NotifyMessage msg = item as Form1.NotifyMessage;
                Color mark = msg == null ? Color.Gray
                    : msg.ICONS == Form1.Notify.DANGER ? Color.Firebrick
                    : msg.ICONS == Form1.Notify.WARNING ? Color.Orange
                    : msg.ICONS == Form1.Notify.SUCCESS ? Color.SeaGreen : Color.SteelBlue;
                using (SolidBrush brush = new SolidBrush(mark))
                    e.Graphics.FillRectangle(brush, e.Bounds.X + 2, e.Bounds.Y + 4, 6, e.Bounds.Height - 8);
                Rectangle text = new Rectangle(e.Bounds.X + 14, e.Bounds.Y, e.Bounds.Width - 14, e.Bounds.Height);
                TextRenderer.DrawText(e.Graphics, item.ToString(), e.Font, text, e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            }
            e.DrawFocusRectangle();
        }
    }
}
