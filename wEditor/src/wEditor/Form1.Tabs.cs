using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using wEditor.Extended;

namespace wEditor
{
    public partial class Form1 : Form
    {
        private Finder finder = new Finder();
        private string AfterAction = "";

        private void Form1_Load(object sender, EventArgs e)
        {
            ExtraTOOLS();
            GenerateTOOLSHTML();
            LoadQueeCommand();
            LoadProjects();
            splitContainer6.Panel2Collapsed = Settings.Default.ftppanelstatus;
            splitContainer5.Panel1Collapsed = Settings.Default.snipanelstatus;
            splitContainer3.Panel2Collapsed = true;
            if (File.Exists(RecentFile)) RecentOp.AddRange(File.ReadAllLines(RecentFile).Where(File.Exists));
            ReloadRecent();
            ReloadServers();
            SnipsetLoad(" ");
            ToggleEnable();
        }

        /// <summary>
        /// Asks about every changed tab (Cancel keeps the window open), then saves the window
        /// bounds and state, the recent list and the console programs.
        /// </summary>
        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            foreach (TsFile tab in FileToolStrip.Items)
            {
                if (!AskSave(tab))
                {
                    e.Cancel = true;
                    return;
                }
            }
            Settings.Default.WindowState = WindowState == FormWindowState.Minimized ? FormWindowState.Normal : WindowState;
            Settings.Default.WindowPosition = WindowState == FormWindowState.Normal ? DesktopBounds : RestoreBounds;
            Settings.Default.Save();
            File.WriteAllLines(RecentFile, RecentOp);
            SaveQueeCommand();
        }

        private void Form1_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (!e.Control) return;
            if (e.KeyCode == Keys.S) DiskSave.PerformClick();
            else if (e.KeyCode == Keys.O) OpenFile.PerformClick();
            else if (e.KeyCode == Keys.N) NewFile.PerformClick();
            else if (e.KeyCode == Keys.F) FindButton.PerformClick();
        }

        /// <summary>
        /// Opens a local file in a new tab, or shows its tab when it is already open. Files that
        /// do not exist or whose extension is not in AllowedFiles are refused with a notification.
        /// </summary>
        private void OpenFileCMD(string path)
        {
            foreach (TsFile tab in FileToolStrip.Items)
            {
                if (tab.FileName != "" && tab.FileName == Path.GetFullPath(path))
                {
                    tab.PerformClick();
                    return;
                }
            }
            if (!File.Exists(path) || !AllowedFiles.Contains(Path.GetExtension(path).ToLowerInvariant()))
            {
                ADD2NOT("Cannot open " + path, Notify.WARNING);
                return;
            }
            OpenTab(new TsFile(Path.GetFullPath(path), false, "", "New document.html", 0, "", "", "", ""));
        }

        private void OpenTab(TsFile nf)
        {
            inEdit = nf;
            AddToRecentList(nf);
            nf.Click += File_Click;
            nf.MouseDown += File_MouseDown;
            FileToolStrip.Items.Add(nf);
            InEditSet();
        }

        private void OpenFile_Click(object sender, EventArgs e)
        {
            openFileDialog1.FileName = "";
            openFileDialog1.Multiselect = true;
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                foreach (string file in openFileDialog1.FileNames) OpenFileCMD(file);
            }
        }

        private void NewFile_Click(object sender, EventArgs e)
        {
            OpenTab(new TsFile("", false, "", "New document.html", 0, "", "", "", ""));
        }

        /// <summary>
        /// Saves the current tab to its file; a document with no file yet goes through Save As.
        /// </summary>
        private void DiskSave_Click(object sender, EventArgs e)
        {
            if (inEdit == null) return;
            if (inEdit.Filemode == TsFile.eFileMode.LOCAL) inEdit.Save();
            else if (inEdit.Filemode == TsFile.eFileMode.NEW || inEdit.Filemode == TsFile.eFileMode.WEB) toolStripBSaveas_Click(sender, e);
            else if (inEdit.Filemode == TsFile.eFileMode.DATABASE) SaveCELL(inEdit);
            else if (inEdit.Filemode == TsFile.eFileMode.REMOTE) SaveRemote(inEdit);
        }

        /// <summary>
        /// For a changed tab asks whether to save it: Yes saves as Save does (a new or web tab is
        /// written where a file dialog says), No drops the changes. False means Cancel.
        /// </summary>
        private bool AskSave(TsFile tab)
        {
            if (tab.Saved) return true;
            DialogResult answer = MessageBox.Show("Save changes to " + tab.ToolTipText + "?", Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            if (answer == DialogResult.Yes)
            {
                if (tab.Filemode == TsFile.eFileMode.LOCAL) tab.Save();
                else if (tab.Filemode == TsFile.eFileMode.DATABASE) SaveCELL(tab);
                else if (tab.Filemode == TsFile.eFileMode.REMOTE) SaveRemote(tab);
                else
                {
                    SaveFileDialog dlg = new SaveFileDialog();
                    if (dlg.ShowDialog() != DialogResult.OK) return false;
                    File.WriteAllText(dlg.FileName, tab.Editor.Text);
                }
            }
            return answer != DialogResult.Cancel;
        }

        /// <summary>
        /// Closes a tab after asking about unsaved changes; the tab to its right (else its left)
        /// becomes current when the closed one was.
        /// </summary>
        private void Remove(TsFile tab)
        {
            if (tab == null || !AskSave(tab)) return;
            if (tab == inEdit)
            {
                int i = FileToolStrip.Items.IndexOf(tab);
                inEdit = (TsFile)(i + 1 < FileToolStrip.Items.Count ? FileToolStrip.Items[i + 1] : i > 0 ? FileToolStrip.Items[i - 1] : null);
            }
            FileToolStrip.Items.Remove(tab);
            tab.Editor.Dispose();
        }

        /// <summary>
        /// Shows the current tab's editor in the editor panel, marks its tab and puts its path in
        /// the status bar.
        /// </summary>
        private void InEditSet()
        {
            PanelEditor.Controls.Clear();
            foreach (TsFile tab in FileToolStrip.Items) tab.Checked = tab == inEdit;
            statusText.Text = inEdit == null ? "" : inEdit.FileName;
            if (inEdit == null) return;
            PanelEditor.Controls.Add(inEdit.Editor);
            inEdit.Editor.Focus();
        }

        /// <summary>
        /// The editor-only buttons are enabled only while a tab is open.
        /// </summary>
        private void ToggleEnable()
        {
            bool open = FileToolStrip.Items.Count > 0;
            foreach (ToolStripItem item in new ToolStripItem[] { DiskSave, FindButton, Undo, Redo, SpinColor, MinimizeSel, toolStripBSaveas, SaveAS, ghostbox1, BeautyIT, LoseBtn, SmallCaps, UpperCaps, ZoomIn, ZoomOut, TOHTML })
                item.Enabled = open;
        }

        private void File_Click(object sender, EventArgs e)
        {
            inEdit = (TsFile)sender;
            InEditSet();
        }

        /// <summary>
        /// A right click on a tab makes it current and opens the tab menu.
        /// </summary>
        private void File_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right) return;
            inEdit = (TsFile)sender;
            InEditSet();
            contextMenuTSFILE.Show(Cursor.Position);
        }

        private void FileToolStrip_ItemAdded(object sender, ToolStripItemEventArgs e)
        {
            TsFile tab = (TsFile)e.Item;
            tab.Editor.ContextMenuStrip = editorContex;
            tab.Editor.TextChanged += Editor_TextChanged;
            tab.Editor.KeyPress += Editor_KeyPress;
            inEdit = tab;
            ToggleEnable();
            InEditSet();
        }

        /// <summary>
        /// Puts a file at the top of the Recent menu (ten entries at most); documents with no
        /// local file are not listed.
        /// </summary>
        private void AddToRecentList(TsFile file)
        {
            if (string.IsNullOrEmpty(file.FileName)) return;
            RecentOp.Remove(file.FileName);
            RecentOp.Insert(0, file.FileName);
            if (RecentOp.Count > 10) RecentOp.RemoveRange(10, RecentOp.Count - 10);
            ReloadRecent();
        }

        private void ReloadRecent()
        {
            NewOpen.DropDownItems.Clear();
            foreach (string path in RecentOp) NewOpen.DropDownItems.Add(new RecentItem(path));
        }

        private void Undo_Click(object sender, EventArgs e)
        {
            if (editor != null) editor.Undo();
        }

        private void Redo_Click(object sender, EventArgs e)
        {
            if (editor != null) editor.Redo();
        }

        private void FindButton_Click(object sender, EventArgs e)
        {
            if (editor != null) FindIT(editor.SelectedText);
        }

        private void LeftToggle_Click(object sender, EventArgs e)
        {
            splitContainer5.Panel1Collapsed = !splitContainer5.Panel1Collapsed;
            Settings.Default.snipanelstatus = splitContainer5.Panel1Collapsed;
            Settings.Default.Save();
        }

        private void MinimizeSel_Click(object sender, EventArgs e)
        {
            if (editor != null) Action(Minify(target));
        }
    }
}
