/*
 * Runs a floating find-and-replace window over a Scintilla editor, handing every search and
 * replacement to the Finder held in the finder property and showing each result in the status
 * label toolSlab. ShowSet has to run before the buttons or activation handlers are used, because
 * it supplies finder, editor and the saved position, and the handlers use finder without a null
 * check. Activation re-reads the editor from the owning Form1 and restores opacity, while every
 * move writes the window position to Settings.Default.SearchLocation.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using ScintillaNET;

namespace wEditor
{
    /// <summary>
    /// Floating find-and-replace window. Closing only hides it, so one instance keeps its search
    /// state and is shown again through ShowSet.
    /// </summary>
    public class GhostReplace : Form
    {
        private Label label1;
        private Label label2;
        private Button repthis;
        private Button repall;
        private CheckBox igorecase;
        private CheckBox regexp;
        private Button Fnext;

        private bool MouseDown = false;

        /// <summary>
        /// Editor that searches and replacements act on; ShowSet sets it and OnActivated refreshes
        /// it from the owner.
        /// </summary>
        public Scintilla editor
        {
            get;
            set;
        }
        /// <summary>
        /// Search object whose state carries over between Find calls, which is why handlers call
        /// resetFind after edits or option changes.
        /// </summary>
        public Finder finder
        {
            get;
            set;
        }
        /// <summary>
        /// The find and replacement boxes; terms that are used are passed to AddToMat.
        /// </summary>
        private GhostNormbox tofind;
        private GhostNormbox toreplace;
        private StatusStrip statusStrip1;
        private ToolStripStatusLabel toolSlab;
        

        private System.ComponentModel.IContainer components = null;
        public GhostReplace()
        {
            InitializeComponent();
        }
        protected override void OnClosing(CancelEventArgs e)
        {
            // Cancelling the close and hiding keeps the form and its controls alive for the next
            // ShowSet.
            e.Cancel = true;
            Hide();
            // The base call still raises Closing, with Cancel already set to true.
            base.OnClosing(e);
        }
        private void tofind_TextChanged(object sender, EventArgs e)
        {
        }
        protected override void OnDeactivate(EventArgs e)
        {
            // Faded while inactive; OnActivated and ShowSet restore 0.96.
            Opacity = 0.36;
            base.OnDeactivate(e);
        }
        protected override void OnActivated(EventArgs e)
        {
            try
            {
                // If Owner is null or not a Form1 the call throws and the window hides, while
                // editor keeps its previous value.
                editor = (Owner as Form1).getEditor();
            }
            catch (Exception)
            {
                Hide();
            }
            // If the cast failed, editor may still be null from construction, so the selection is
            // read only when an editor is set.
            if (editor != null)
            {
               // Fill the find box from the selection only when it is empty, so a typed term is
               // not overwritten.
               if (string.IsNullOrEmpty(tofind.Text))
                {
                    if (!string.IsNullOrEmpty(editor.SelectedText))
                        tofind.Text = editor.SelectedText;
                }
            }
            Opacity = 0.96;
            // Re-applied on each activation because ShowSet may have swapped in another finder.
            finder.IgnoreCase = igorecase.Checked;
            base.OnActivated(e);
        }

        /// <summary>
        /// An empty find term does nothing; otherwise the count returned by ReplaceAll is shown,
        /// for example "Replaced 3 times".
        /// </summary>
        private void repall_Click(object sender, EventArgs e)
        {
            if (tofind.Text != "")
            {
                toolSlab.Text = "Replaced " + finder.ReplaceAll(tofind.Text, toreplace.Text, editor).ToString() + " times";
                tofind.AddToMat(tofind.Text);
                // Reset after a bulk replace so the next Find starts over instead of continuing
                // from a stale position.
                finder.resetFind();
                toreplace.AddToMat(toreplace.Text);
            }
        }

        /// <summary>
        /// Does nothing without an editor or with an empty term; after one replacement it searches
        /// again so the next match is selected and reported.
        /// </summary>
        private void repthis_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                if (tofind.Text != "")
                {
                    // A non-empty selection is taken as the current match and replaced first.
                    // Otherwise it searches, and replaces only if the search selected something.
                    if (editor.SelectedText != "")
                    {
                        editor.ReplaceSelection(toreplace.Text);
                        // The search is reset before the follow-up Find because the text has just
                        // been edited.
                        finder.resetFind();
                        toolSlab.Text = finder.Find(tofind.Text, editor);
                    }
                    else
                    {
                        toolSlab.Text = finder.Find(tofind.Text, editor);
                        if (editor.SelectedText != "")
                        {
                            editor.ReplaceSelection(toreplace.Text);
                            finder.resetFind();
                            toolSlab.Text = finder.Find(tofind.Text, editor);
                        }
                    }
                }
            }
        }

        private void igorecase_CheckedChanged(object sender, EventArgs e)
        {
            finder.IgnoreCase = igorecase.Checked;
            // Any option change restarts the search so old match state is not reused with new
            // rules.
            finder.resetFind();
        }

        private void regexp_CheckedChanged(object sender, EventArgs e)
        {
            finder.UseRegularexp = regexp.Checked;
            finder.resetFind();
        }

        private void Skipthis_Click(object sender, EventArgs e)
        {
            finder.SkipThis(tofind.Text);
        }

        /// <summary>
        /// On any Enabled change with a non-empty term, the search restarts and its result is
        /// shown.
        /// </summary>
        protected override void OnEnabledChanged(EventArgs e)
        {
            if (editor != null)
            {
                // This overwrites the find box with the selection, even when that is empty.
                tofind.Text = editor.SelectedText;
            }
            if (tofind.Text != "")
            {
                finder.resetFind();
                toolSlab.Text = finder.Find(tofind.Text, editor);
                tofind.AddToMat(tofind.Text);
            }
            base.OnEnabledChanged(e);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
        }

        /// <summary>
        /// Whenever the form becomes visible with a term in tofind, the search restarts, so the
        /// first reported match comes from a fresh search.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            if (Visible && tofind.Text != "")
            {
                finder.resetFind();
                toolSlab.Text = finder.Find(tofind.Text, editor);
                tofind.AddToMat(tofind.Text);
            }
            base.OnVisibleChanged(e);
        }

       /// <summary>
       /// Showing does not take focus, so ShowSet focuses tofind explicitly.
       /// </summary>
       protected override bool ShowWithoutActivation
        {
            get
            {
                return true;
            }
        }

        private void GhostReplace_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Unlike the visibility handlers, this does not call resetFind first, so finder's state
        /// carries over between clicks.
        /// </summary>
        private void Fnext_Click(object sender, EventArgs e)
        {
            toolSlab.Text = finder.Find(tofind.Text, editor);
            tofind.AddToMat(tofind.Text);
        }

        /// <summary>
        /// Return is marked both Handled and SuppressKeyPress so the box does not also process the
        /// key; the Find result here is not written to toolSlab.
        /// </summary>
        private void Tofind_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                e.Handled = e.SuppressKeyPress = true;                
                finder.Find(tofind.Text, editor);
                tofind.AddToMat(tofind.Text);
            }
        }

        /// <summary>
        /// Stores the finder and editor this window works with, restores the saved position and
        /// then shows or focuses the window.
        /// </summary>
        internal void ShowSet(Finder finder, Scintilla editor,string search)
        {
            // A passed search term is used only when the find box is empty, so text already typed
            // is kept.
            if (tofind.Text == "")
                tofind.Text = search;
            this.finder = finder;            
            this.editor = editor;
            Point OldPos = Settings.Default.SearchLocation;
            StartPosition = FormStartPosition.Manual;
            // (0,0) means no saved position. Use the screen holding the current Location: right
            // edge minus two form widths, 200 px below the top. For example, a screen spanning
            // 0–1920 and a Width of 390 give X = 1140. If no screen contains Location, the setting
            // stays (0,0).
            if (OldPos.X == 0 && OldPos.Y == 0)
            {
                foreach (Screen s in Screen.AllScreens)
                {
                    if (s.Bounds.Contains(Location))
                    {
                        Settings.Default.SearchLocation = new Point(s.Bounds.Right - Width * 2, s.Bounds.Top + 200);
                        Settings.Default.Save();
                    }
                }
            }
            // StartPosition was set to Manual above; otherwise WinForms would ignore Location when
            // the form is shown.
            Location = Settings.Default.SearchLocation;
            // With no owner the form is shown and focused. With an owner, an already visible
            // window is only brightened and focused, and a hidden one is shown owned by the
            // owner's Form1.
            if (Owner == null)
            {
                Show(Owner);
                tofind.Focus();
                Opacity = 0.96;
            }
            else{
                if (Visible)
                {
                    Opacity = 0.96;  
                    tofind.Focus();
                }
                else
                {
                    Show(Owner.FindForm() as Form1);
                    tofind.Focus();
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            MouseDown = true;
            base.OnMouseDown(e);
        }

        /// <summary>
        /// Every position change is saved at once, including the Location that ShowSet assigns.
        /// </summary>
        protected override void OnLocationChanged(EventArgs e)
        {
            Settings.Default.SearchLocation = Location;
            Settings.Default.Save();            
            // OnMove is overridden empty, so the Move event is raised only here, after the new
            // position is saved.
            base.OnMove(e);
            base.OnLocationChanged(e);
        }

        protected override void OnMove(EventArgs e)
        {
        }

        private void Tofind_TextChanged_1(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// This is the handler wired to tofind's KeyDown in InitializeComponent. Return searches
        /// and shows the result, but the key is not suppressed and the term is not passed to
        /// AddToMat.
        /// </summary>
        private void Tofind_KeyDown_1(object sender, KeyEventArgs e)
        {           
            if (e.KeyCode == Keys.Return)
            {                
                toolSlab.Text = finder.Find(tofind.Text, editor);               
            }
        }

        /// <summary>
        /// components stays null unless the designer creates it; the child controls are disposed
        /// through the base call.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Builds the layout. igorecase starts checked, so the first activation sets IgnoreCase to
        /// true on the finder passed in by ShowSet.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.repthis = new System.Windows.Forms.Button();
            this.repall = new System.Windows.Forms.Button();
            this.igorecase = new System.Windows.Forms.CheckBox();
            this.regexp = new System.Windows.Forms.CheckBox();
            this.Fnext = new System.Windows.Forms.Button();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolSlab = new System.Windows.Forms.ToolStripStatusLabel();
            this.toreplace = new GhostNormbox();
            this.tofind = new GhostNormbox();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(32, 17);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(33, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Find :";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(12, 46);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(53, 13);
            this.label2.TabIndex = 3;
            this.label2.Text = "Replace :";
            // 
            // repthis
            // 
            this.repthis.Location = new System.Drawing.Point(305, 41);
            this.repthis.Name = "repthis";
            this.repthis.Size = new System.Drawing.Size(57, 23);
            this.repthis.TabIndex = 2;
            this.repthis.Text = "Replace";
            this.repthis.UseVisualStyleBackColor = true;
            this.repthis.Click += new System.EventHandler(this.repthis_Click);
            // 
            // repall
            // 
            this.repall.Location = new System.Drawing.Point(221, 70);
            this.repall.Name = "repall";
            this.repall.Size = new System.Drawing.Size(141, 23);
            this.repall.TabIndex = 5;
            this.repall.Text = "Replace all";
            this.repall.UseVisualStyleBackColor = true;
            this.repall.Click += new System.EventHandler(this.repall_Click);
            // 
            // igorecase
            // 
            this.igorecase.AutoSize = true;
            this.igorecase.Checked = true;
            this.igorecase.CheckState = System.Windows.Forms.CheckState.Checked;
            this.igorecase.Location = new System.Drawing.Point(133, 74);
            this.igorecase.Name = "igorecase";
            this.igorecase.Size = new System.Drawing.Size(82, 17);
            this.igorecase.TabIndex = 6;
            this.igorecase.Text = "Ignore case";
            this.igorecase.UseVisualStyleBackColor = true;
            this.igorecase.CheckedChanged += new System.EventHandler(this.igorecase_CheckedChanged);
            // 
            // regexp
            // 
            this.regexp.AutoSize = true;
            this.regexp.Location = new System.Drawing.Point(22, 74);
            this.regexp.Name = "regexp";
            this.regexp.Size = new System.Drawing.Size(105, 17);
            this.regexp.TabIndex = 7;
            this.regexp.Text = "Reg expressoion";
            this.regexp.UseVisualStyleBackColor = true;
            this.regexp.CheckedChanged += new System.EventHandler(this.regexp_CheckedChanged);
            // 
            // Fnext
            // 
            this.Fnext.Location = new System.Drawing.Point(305, 12);
            this.Fnext.Name = "Fnext";
            this.Fnext.Size = new System.Drawing.Size(57, 23);
            this.Fnext.TabIndex = 1;
            this.Fnext.Text = "Next";
            this.Fnext.UseVisualStyleBackColor = true;
            this.Fnext.Click += new System.EventHandler(this.Fnext_Click);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolSlab});
            this.statusStrip1.Location = new System.Drawing.Point(0, 108);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(381, 22);
            this.statusStrip1.TabIndex = 13;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // toolSlab
            // 
            this.toolSlab.Name = "toolSlab";
            this.toolSlab.Size = new System.Drawing.Size(366, 17);
            this.toolSlab.Spring = true;
            this.toolSlab.Text = " ";
            // 
            // toreplace
            // 
            this.toreplace.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toreplace.FormattingEnabled = true;
            this.toreplace.Location = new System.Drawing.Point(71, 41);
            this.toreplace.Name = "toreplace";
            this.toreplace.Size = new System.Drawing.Size(225, 24);
            this.toreplace.TabIndex = 11;
            // 
            // tofind
            // 
            this.tofind.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tofind.FormattingEnabled = true;
            this.tofind.Location = new System.Drawing.Point(71, 14);
            this.tofind.Name = "tofind";
            this.tofind.Size = new System.Drawing.Size(225, 24);
            this.tofind.TabIndex = 0;
            this.tofind.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Tofind_KeyDown_1);
            // 
            // GhostReplace
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(381, 130);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.toreplace);
            this.Controls.Add(this.tofind);
            this.Controls.Add(this.Fnext);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.regexp);
            this.Controls.Add(this.igorecase);
            this.Controls.Add(this.repall);
            this.Controls.Add(this.repthis);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "GhostReplace";
            this.Opacity = 0.96D;
            this.ShowInTaskbar = false;
            this.Text = "  Find & Replace";
            this.Load += new System.EventHandler(this.GhostReplace_Load);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
