/*
 * Defines four notification levels and a message type that pairs text with a level. ToString
 * returns only the text, so list controls show the message.
 */
using System.Windows.Forms;
using wEditor.Properties;
using wEditor.Utils;

namespace wEditor
{
    public partial class Form1 : Form
    {
        public enum Notify
        {
            INFO,
            WARNING,
            SUCCESS,
            DANGER
        }

        internal class NotifyMessage
        {
            public string MESSAGE { get; set; }

            public Notify ICONS { get; set; }

            public override string ToString()
            {
                return MESSAGE;
            }

            public NotifyMessage(string v, Notify notifi)
            {
                MESSAGE = v;
                ICONS = notifi;
            }
        }
    }
}
