/*
 * Provides an owner-drawn list of text snippets that can both take dropped text and be dragged
 * from. Each entry is an ItPan holding the full text (ToStri), a shorter label (Display), an icon
 * and a language tag. AddItem builds these entries from supplied or dropped strings and rejects
 * duplicates that differ only in case. OnDrawItem paints the icon, label and language tag for each
 * row. A left press in OnMouseDown starts a copy drag of every selected entry's full text, and the
 * MOUSEISDOWNBYME flag keeps that drag from being dropped back into the same list.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace wEditor.Extended
{
    class StringMan : ListBox
    {
        /// <summary>
        /// One list entry. The constructor taking a Keywordo uses its Value for both the label and
        /// Text and keeps the keyword. The string constructor leaves Keywd null. Neither
        /// constructor sets lang, so it keeps its enum default until it is assigned.
        /// </summary>
        public class ItPan
        {
            private string _display;
            private string _tostring;
            private string _text;
            private Bitmap _bitmap;
            public string Display
            {
                get
                {
                    return this._display;
                }
                set
                {
                    this._display = value;
                }
            }
            /// <summary>
            /// The full text. AddItem compares it when checking for duplicates, and OnMouseDown
            /// puts it into the drag data.
            /// </summary>
            public string ToStri
            {
                get
                {
                    return this._tostring;
                }
                set
                {
                    this._tostring = value;
                }
            }
            public string Text
            {
                get
                {
                    return this._text;
                }
                set
                {
                    this._text = value;
                }
            }
            public Bitmap Image
            {
                get
                {
                    return this._bitmap;
                }
                set
                {
                    this._bitmap = value;
                }
            }
            public Snipsets.LANGUAGE lang { get; set; }
            public TsFile.Keywordo Keywd { get; set; }
            public ItPan(Bitmap image, TsFile.Keywordo keywd, string tostring)
            {
                Image = image;
                Display = keywd.Value;
                ToStri = tostring;
                Text = keywd.Value;
                Keywd = keywd;
            }
            public ItPan(Bitmap image, string display, string tostring)
            {
                Image = image;
                Display = display;
                ToStri = tostring;
                Text = display;
            }
        }


        /// <summary>
        /// Must be true for dropped text to be added. When it is false, OnDragEnter still shows the
        /// copy cursor, but OnDragDrop ignores the drop.
        /// </summary>
        public bool AllowINdrag { get; set; }

        /// <summary>
        /// Set when a left-button drag starts in this list. While set, selection-change events are
        /// held back and text dropped onto the list is not added, so dragging an item onto itself
        /// does not duplicate it. It is cleared when the press ends, and when the mouse leaves.
        /// </summary>
        private bool MOUSEISDOWNBYME = false;

        public StringMan()
        {
            this.BorderStyle = BorderStyle.None;
            // Owner drawing with fixed 20-pixel rows sends all row painting through OnDrawItem
            // below.
            base.DrawMode = DrawMode.OwnerDrawFixed;
            base.ItemHeight = 20 ;
            this.AllowDrop = true;
        }

        public void AddItem(string items)
        {

            // The duplicate check compares full texts while ignoring case, so adding "Foo" after
            // "foo" does nothing. Each item is cast to ItPan, so the list must hold only ItPan
            // entries.
            foreach (var w in base.Items)
            {
                if (((wEditor.Extended.StringMan.ItPan)(w)).ToStri.ToLower() == items.ToLower()) return;
            }
            string visual = items;
            // Labels of 30 or more characters are cut to their first 29, so a 35-character string
            // shows 29 characters, while one of exactly 29 is kept whole. The full string still
            // goes into ToStri.
            if (visual.Length >= 30)
                if (visual.Length >= 29)
                {
                    visual = items.Substring(0, 29);
                }
            // Each entry gets its own copy of the clone icon resource.
            Bitmap a = new Bitmap(Properties.Resources.clone);
            base.Items.Add(new ItPan(a, visual, items));
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            try
            {
                e.DrawBackground();
                e.DrawFocusRectangle();
                // A negative index means there is no item to paint, so only the background and
                // focus rectangle are drawn.
                if (e.Index < 0) return;

                ItPan newOne = (ItPan)base.Items[e.Index];
                if (newOne == null) return;
                String txt = newOne.Display;
                // Labels over 80 characters are shown as their first 45 plus " ...", so an
                // 81-character label draws 45 characters and the ellipsis. Labels made by AddItem
                // are at most 29 characters, so this only affects labels set directly through the
                // ItPan constructors.
                if (txt.Length > 80)
                    txt = txt.Substring(0, 45) + " ...";
                // The text starts 28 pixels in, to the right of the icon, which is drawn 4 pixels
                // from the row's left edge.
                e.Graphics.DrawString(txt, this.Font, SystemBrushes.ControlText, new Point(e.Bounds.X + 26 + 2, e.Bounds.Y + 2));

                e.Graphics.DrawImage(newOne.Image, new Point(e.Bounds.X + 2 + 2, e.Bounds.Y + 2));
                StringFormat sf = new StringFormat
                {
                    Alignment = StringAlignment.Far
                };

                // The language tag uses a 6-point font and is right-aligned by sf, 6 pixels below
                // the row top. A new font and format are made on every row paint, so both are
                // disposed once drawing is done.
                Font langFont = new Font(this.Font.FontFamily, 6f, FontStyle.Regular);
                Rectangle langRect = new Rectangle(
                        e.Bounds.X,
                        e.Bounds.Y + 6,
                        e.Bounds.Width,
                        e.Bounds.Height);

                e.Graphics.DrawString(newOne.lang.ToString(), langFont, SystemBrushes.ActiveBorder, langRect, sf);
                langFont.Dispose();
                sf.Dispose();



            }
            catch (Exception)
            {
            }
        }


        protected override void OnDragEnter(DragEventArgs e)
        {
            base.OnDragEnter(e);
            // Only plain string data gets the copy effect. Any other data is refused here, so it
            // never reaches OnDragDrop.
            if (e.Data.GetDataPresent(DataFormats.StringFormat))
                e.Effect = DragDropEffects.Copy;
            else
                e.Effect = DragDropEffects.None;
        }

        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            if (drgevent.Data.GetDataPresent(DataFormats.StringFormat))
            {
                if (!MOUSEISDOWNBYME)
                {
                    if (AllowINdrag)
                    {
                        // The dropped string is added whole, line breaks included. A multi-row
                        // drag from another StringMan arrives as one string with one line per row,
                        // so it becomes a single entry.
                        string i = (string)drgevent.Data.GetData(DataFormats.StringFormat);
                        AddItem(i);
                    }
                }
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            MOUSEISDOWNBYME = false;

            base.OnMouseLeave(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);

        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if (MOUSEISDOWNBYME) return;
            base.OnSelectedIndexChanged(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Right)
            {
                // A right click clears the whole selection after the base handling has run.
                base.ClearSelected();
            }
            if (e.Button == MouseButtons.Left && e.Clicks == 1)
            {
                try
                {
                    // IndexFromPoint gives -1 over empty space below the rows. The indexer then
                    // throws, the catch swallows the error, and no drag starts. The flag has
                    // already been set by then, and the finally block clears it.
                    int index = IndexFromPoint(e.Location);
                    MOUSEISDOWNBYME = true;
                    object itemUnderMouse = base.Items[index];
                    // The row under the mouse is added to the rows already selected, so the drag
                    // carries every selected entry, one full text per line.
                    base.SelectedItems.Add(itemUnderMouse);
                    StringBuilder builder = new StringBuilder();
                    foreach (ItPan item in base.SelectedItems)
                        builder.AppendLine(item.ToStri);
                    string snippets = builder.ToString();
                    // The text is offered in both the Unicode and the plain string format.
                    // OnDragEnter and OnDragDrop look only for the plain format.
                    DataObject data = new DataObject(DataFormats.UnicodeText, snippets);
                    data.SetData(DataFormats.StringFormat, snippets);

                    // DoDragDrop returns only when the drag ends, so the flag stays set for the
                    // whole drag and is cleared in finally afterwards.
                    DoDragDrop(data, DragDropEffects.Copy);




                }
                catch (Exception)
                {

                }
                finally
                {
                    MOUSEISDOWNBYME = false;
                }
            }


        }
    }
}
