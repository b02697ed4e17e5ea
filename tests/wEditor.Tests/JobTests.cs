/*
 * Drives the editor's main form through its menu and toolbar items and checks the visible result
 * of each job. The jobs are start-up panels and command-line files, new, open and save, the tab
 * context menu, the recent list, restored window state, and the edit commands. Each test starts a
 * form, acts through named controls or private methods, then asserts on tabs, editor text, files
 * on disk or the clipboard before closing the form. Window bounds, panel states and recent files
 * outlast a form, so two tests close one form and start another to check them.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ScintillaNET;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> One test per job of the editor, run through Form1 as the program builds it. </summary>
    public class JobTests
    {
        /// <summary>
        /// xUnit builds a new instance for every test, so Reset is called ahead of each test rather
        /// than once for the class.
        /// </summary>
        public JobTests()
        {
            Ui.Reset();
        }

        [Fact]
        public void StartsWithPanelsAndOpensTheCommandLineFile()
        {
            // The path is passed as a start-up argument, so it must come up as the only tab, with
            // the file name as its text and the file content in its editor.
            string file = Ui.TempFile("start.html", "<p>start</p>");
            Form1 form = Ui.Start(file);
            Assert.True(Ui.Get<ToolStrip>(form, "MenuStrip").Visible);
            // Both side panels start expanded: Panel1 of splitContainer5 and Panel2 of
            // splitContainer6, the same two that the window-state test collapses.
            Assert.False(Ui.Get<SplitContainer>(form, "splitContainer5").Panel1Collapsed);
            Assert.False(Ui.Get<SplitContainer>(form, "splitContainer6").Panel2Collapsed);
            Extended.TsFile tab = Assert.Single(Ui.Tabs(form));
            Assert.Equal("start.html", tab.Text);
            Assert.Equal("<p>start</p>", tab.Editor.Text);
            // The current tab's editor must be the control hosted in PanelEditor, so the tab and
            // the editing area stay linked.
            Assert.Same(tab.Editor, Ui.Get<Panel>(form, "PanelEditor").Controls[0]);
            form.Close();
        }

        [Fact]
        public void NewOpenSaveAndSaveAs()
        {
            string file = Ui.TempFile("open.css", "a{}");
            string copy = Path.Combine(Path.GetDirectoryName(file), "saved-as.css");
            File.Delete(copy);
            Form1 form = Ui.Start();
            // Save starts disabled with no tab open; a new document enables it, and closing every
            // tab at the end disables it again.
            Assert.False(Ui.Get<ToolStripItem>(form, "DiskSave").Enabled);

            Ui.Click(form, "NewFile");
            Assert.Equal("New document.html", Ui.Current(form).Text);
            Assert.True(Ui.Get<ToolStripItem>(form, "DiskSave").Enabled);

            // The handler is registered before the click because the dialog opens during the click
            // and must be answered there.
            Ui.OnDialog(d => Ui.ChooseFile(d, file, "Open"));
            Ui.Click(form, "OpenFile");
            Extended.TsFile tab = Ui.Current(form);
            Assert.Equal(file, tab.FileName);
            Assert.Equal("a{}", tab.Editor.Text);

            // After the edit, DiskSave writes to the tab's own path without a dialog, since no
            // handler is set.
            tab.Editor.Text = "b{}";
            Ui.Click(form, "DiskSave");
            Assert.Equal("b{}", File.ReadAllText(file));

            Ui.OnDialog(d => Ui.ChooseFile(d, copy, "Save"));
            // Save-as writes the copy and retargets the current tab to the new path, so later
            // saves go to the copy.
            Ui.Click(form, "toolStripBSaveas");
            Assert.Equal("b{}", File.ReadAllText(copy));
            Assert.Equal(copy, Ui.Current(form).FileName);

            // Marking every tab saved keeps the close items from asking about unsaved changes,
            // with no dialog handler set.
            foreach (Extended.TsFile open in Ui.Tabs(form)) open.Saved = true;
            // The first item closes every tab except the current one, and the second closes the
            // current one, so no tab is left.
            Ui.Get<ToolStripItem>(form, "chiToolStripMenuItem").PerformClick();
            Ui.Click(form, "chiudiToolStripMenuItem");
            Assert.Empty(Ui.Tabs(form));
            Assert.False(Ui.Get<ToolStripItem>(form, "DiskSave").Enabled);
            form.Close();
        }

        [Fact]
        public void TabMenuClosesCopiesNameAndOpensFolder()
        {
            // Four files a to d open in order, so tab 1 is b.html, and each file's content is its
            // own letter.
            string[] files = "a b c d".Split(' ').Select(n => Ui.TempFile(n + ".html", n)).ToArray();
            Form1 form = Ui.Start(files);
            Extended.TsFile b = Ui.Tabs(form)[1];
            // A right-button mouse-down is sent straight to the private handler; it must both make
            // b current and show the tab context menu.
            Ui.Call(form, "File_MouseDown", b, new MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0));
            Assert.Same(b, Ui.Current(form));
            Assert.True(Ui.Get<ContextMenuStrip>(form, "contextMenuTSFILE").Visible);
            Ui.Get<ContextMenuStrip>(form, "contextMenuTSFILE").Close();

            // With b current, closing to the right drops c and d.
            Ui.Click(form, "closeAllToRightToolStripMenuItem");
            Assert.Equal(new[] { "a.html", "b.html" }, Ui.Tabs(form).Select(t => t.Text));

            Ui.Click(form, "copiaNomeFileToolStripMenuItem");
            Assert.Equal("b.html", Clipboard.GetText());

            // A shell script named explorer.exe is put first on PATH, so the open-in-folder item
            // runs it; the script writes the arguments it gets to the args file.
            string bin = Path.Combine(Path.GetTempPath(), "wEditorTests", "bin");
            Directory.CreateDirectory(bin);
            File.WriteAllText(Path.Combine(bin, "explorer.exe"), "#!/bin/sh\necho \"$@\" > \"" + bin + "/args\"\n");
            System.Diagnostics.Process.Start("chmod", "+x " + bin + "/explorer.exe").WaitForExit();
            // Any args file left from an earlier run is deleted, so the wait below only ends on
            // this run's output.
            File.Delete(Path.Combine(bin, "args"));
            Environment.SetEnvironmentVariable("PATH", bin + ":" + Environment.GetEnvironmentVariable("PATH"));
            Ui.Click(form, "openInExplorerToolStripMenuItem");
            // The script runs as its own process, so the test pumps up to 100 times until the args
            // file appears.
            for (int i = 0; i < 100 && !File.Exists(Path.Combine(bin, "args")); i++) Ui.Pump();
            Assert.Equal("/select," + files[1], File.ReadAllText(Path.Combine(bin, "args")).Trim());

            // Closing to the left from b removes a.
            Ui.Click(form, "closeAllToLeftToolStripMenuItem");
            Assert.Equal(new[] { "b.html" }, Ui.Tabs(form).Select(t => t.Text));

            // OpenFileCMD adds c as the current tab, and the close-others item then leaves only
            // that tab.
            Ui.Call(form, "OpenFileCMD", files[2]);
            Ui.Click(form, "chiToolStripMenuItem");
            Assert.Equal(new[] { "c.html" }, Ui.Tabs(form).Select(t => t.Text));

            // After an edit, closing asks about the change: Cancel keeps the tab, while No closes
            // it without writing, so the file still holds c.
            Ui.Current(form).Editor.Text = "changed";
            Ui.OnDialog(d => Ui.Press(d, "Cancel"));
            Ui.Click(form, "chiudiToolStripMenuItem");
            Assert.Single(Ui.Tabs(form));
            Ui.OnDialog(d => Ui.Press(d, "No"));
            Ui.Click(form, "chiudiToolStripMenuItem");
            Assert.Empty(Ui.Tabs(form));
            Assert.Equal("c", File.ReadAllText(files[2]));
            form.Close();
        }

        [Fact]
        public void RecentListsEarlierFilesAcrossRunsAndOpensThem()
        {
            // The first form opens the file and closes; the second starts with no file and must
            // list the path as its first recent entry.
            string file = Ui.TempFile("recent.php", "<?php ?>");
            Form1 first = Ui.Start(file);
            first.Close();

            Form1 second = Ui.Start();
            ToolStripItem item = Ui.Get<ToolStripDropDownButton>(second, "NewOpen").DropDownItems[0];
            Assert.Equal(file, item.Text);
            item.PerformClick();
            Ui.Pump();
            Assert.Equal(file, Ui.Current(second).FileName);
            second.Close();
        }

        [Fact]
        public void WindowBoundsAndPanelStatesComeBack()
        {
            Form1 first = Ui.Start();
            // Bounds are set and both panels are collapsed through their toggles; closing keeps
            // them, so the second form starts with the same rectangle and collapsed panels.
            first.DesktopBounds = new Rectangle(40, 50, 900, 600);
            Ui.Pump();
            Ui.Click(first, "LeftToggle");
            Ui.Click(first, "FTPHIDE");
            first.Close();

            Form1 second = Ui.Start();
            Assert.Equal(new Rectangle(40, 50, 900, 600), second.DesktopBounds);
            Assert.True(Ui.Get<SplitContainer>(second, "splitContainer5").Panel1Collapsed);
            Assert.True(Ui.Get<SplitContainer>(second, "splitContainer6").Panel2Collapsed);
            second.Close();
        }

        [Fact]
        public void EditCommandsActOnTheCurrentTabAndNotificationsClear()
        {
            // other.js opens last and is current, so the edit replaces var b; Undo brings var b
            // back, Redo brings var c back, and the first tab stays untouched.
            Form1 form = Ui.Start(Ui.TempFile("edit.js", "var a;"), Ui.TempFile("other.js", "var b;"));
            Scintilla editor = Ui.Current(form).Editor;
            editor.Text = "var c;";
            Ui.Click(form, "Undo");
            Assert.Equal("var b;", editor.Text);
            Ui.Click(form, "Redo");
            Assert.Equal("var c;", editor.Text);
            Assert.Equal("var a;", Ui.Tabs(form)[0].Editor.Text);

            // Zoom moves in steps of one from 0, so one ZoomIn gives 1 and one ZoomOut returns it
            // to 0.
            Ui.Click(form, "ZoomIn");
            Assert.Equal(1, editor.Zoom);
            Ui.Click(form, "ZoomOut");
            Assert.Equal(0, editor.Zoom);

            // Select all, copy, cut and paste carry the whole text through the clipboard and back.
            Ui.Click(form, "selezionaTuttoToolStripMenuItem");
            Assert.Equal("var c;", editor.SelectedText);
            Ui.Click(form, "copiaToolStripMenuItem");
            Assert.Equal("var c;", Clipboard.GetText());
            Ui.Click(form, "tagliaToolStripMenuItem");
            Assert.Equal("", editor.Text);
            Ui.Click(form, "incollaToolStripMenuItem");
            Assert.Equal("var c;", editor.Text);

            ListBox notes = Ui.Get<ListBox>(form, "notifyList");
            // A missing path opens no tab and adds a line naming it to the notifications, which
            // toolStripButton2 empties.
            Ui.Call(form, "OpenFileCMD", "missing.html");
            Assert.Equal("Cannot open missing.html", notes.Items[0].ToString());
            Ui.Click(form, "toolStripButton2");
            Assert.Empty(notes.Items);
            foreach (Extended.TsFile open in Ui.Tabs(form)) open.Saved = true;
            form.Close();
        }
    }
}
