/*
 * Provides helpers for the tools tests and runs each tools job of the editor through the main
 * form. The jobs are terminal program buttons, external tools, compiled plugins, the projects
 * panel, svn checkout, the update check, options, about and the status-bar link. Tool makes empty
 * temp folders, compiles C# with CodeDom, serves a folder with python3's http.server on a local
 * port for the update check, and pumps the UI while it waits. Several tests change saved settings
 * or files next to the program, and the constructor deletes programs.txt and processes.xml first
 * so each test starts without them.
 */
using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace wEditor.Tests
{
    /// <summary>
    /// Helpers of the tools tests: a web server (python's http.server) on 127.0.0.1 serving a
    /// temporary folder, small programs compiled at test time, and waiting on the UI.
    /// </summary>
    internal static class Tool
    {
        /// <summary>
        /// Any folder of that name under the temp path is deleted first, so every call returns an
        /// empty directory.
        /// </summary>
        public static string Dir(string name)
        {
            string dir = Path.Combine(Path.GetTempPath(), "wEditorTools", name);
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary> Compiles C# source (a class library, or a program when exe) that may use wEditor. </summary>
        public static void Compile(string source, string output, bool exe = false)
        {
            // References System, Windows Forms and the editor's own assembly, so compiled plugins
            // can return Form1.Result; any compile error fails the test through Assert.Empty on
            // the error list.
            CompilerParameters options = new CompilerParameters { OutputAssembly = output, GenerateExecutable = exe };
            options.ReferencedAssemblies.Add("System.dll");
            options.ReferencedAssemblies.Add("System.Windows.Forms.dll");
            options.ReferencedAssemblies.Add(typeof(Form1).Assembly.Location);
            Assert.Empty(new Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options, source).Errors);
        }

        /// <summary>
        /// Serves the folder on 127.0.0.1 as the update address, starts the editor, clicks
        /// "Check for update" and hands the form on; stops both afterwards.
        /// </summary>
        public static void CheckUpdate(string folder, Action<Form1> then)
        {
            int port = FtpServers.FreePort();
            Process server = Process.Start(new ProcessStartInfo("/usr/bin/python3", "-m http.server " + port + " --bind 127.0.0.1 --directory \"" + folder + "\"") { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true });
            try
            {
                // Both redirected streams are read asynchronously, so the server cannot stall on a
                // full output pipe.
                server.BeginErrorReadLine();
                server.BeginOutputReadLine();
                // Polls with a TCP connection until the server accepts, so the editor's request is
                // never sent before the server listens.
                Until(() => { try { using (new System.Net.Sockets.TcpClient("127.0.0.1", port)) return true; } catch (Exception) { return false; } });
                // updateurl points at this server before the form starts, so the check reads
                // version.txt from the served folder.
                Settings.Default.updateurl = "http://127.0.0.1:" + port + "/";
                Form1 form = Ui.Start();
                Ui.Click(form, "BtnUpdate");
                then(form);
                form.Close();
            }
            finally
            {
                // Kill sits in finally, so the server stops even when an assertion inside then
                // fails.
                server.Kill();
            }
        }

        /// <summary> Pumps the UI until the condition holds (at most 10 s). </summary>
        public static bool Until(Func<bool> done)
        {
            // The condition is tested once more after at most 100 pumps, so the result reflects
            // the final state.
            for (int i = 0; i < 100 && !done(); i++) Ui.Pump();
            return done();
        }

        public static string Notes(Form1 form)
        {
            // Joins every notification with newlines into one string that the tests search.
            return string.Join("\n", Ui.Get<ListBox>(form, "notifyList").Items.Cast<object>());
        }

        public static T Field<T>(Form dialog, string name) where T : Control
        {
            // Find searches child controls recursively and the first match is cast; no match
            // throws on the empty array.
            return (T)dialog.Controls.Find(name, true)[0];
        }

        public static ToolStripItem Item(ToolStripDropDownItem menu, string text)
        {
            // Single throws unless exactly one item has that text, so a duplicate or missing name
            // fails the test.
            return menu.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == text);
        }
    }

    /// <summary> The tools jobs, one test each, run through Form1 as the program builds it. </summary>
    public class ToolsTests
    {
        /// <summary>
        /// Removing programs.txt and processes.xml starts each test with no terminal programs and
        /// no external tools.
        /// </summary>
        public ToolsTests()
        {
            Ui.Reset();
            File.Delete(Path.Combine(Application.StartupPath, "programs.txt"));
            File.Delete(Path.Combine(Application.StartupPath, "processes.xml"));
        }

        [Fact]
        public void TerminalRunsAddedProgramsOneAtATime()
        {
            Form1 form = Ui.Start();
            // The same program is added twice through ADDCMD; both entries are kept, as two lines
            // in programs.txt and as two cat buttons.
            Ui.Click(form, "toolStripButton7");
            Ui.OnDialog(d => Ui.ChooseFile(d, "/bin/cat", "Open"));
            Ui.Click(form, "ADDCMD");
            Ui.OnDialog(d => Ui.ChooseFile(d, "/bin/cat", "Open"));
            Ui.Click(form, "ADDCMD");
            Assert.Equal(new[] { "/bin/cat", "/bin/cat" }, File.ReadAllLines(Path.Combine(Application.StartupPath, "programs.txt")));
            ToolStripItem[] buttons = Ui.Get<ToolStrip>(form, "toolSCMDT").Items.Cast<ToolStripItem>().Where(b => b.Text == "cat").ToArray();
            Assert.Equal(2, buttons.Length);

            buttons[0].PerformClick();
            ConsoleControl.ConsoleControl console = Ui.Get<ConsoleControl.ConsoleControl>(form, "CMDControl1");
            RichTextBox box = (RichTextBox)console.Controls[0];
            // Text goes into the console's RichTextBox, and a Return key-down is raised through
            // the protected OnKeyDown by reflection; cat echoes the line, so it shows twice.
            box.AppendText("typed line");
            typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(box, new object[] { new KeyEventArgs(Keys.Return) });
            Assert.True(Tool.Until(() => box.Text.Split('\n').Count(l => l.Trim() == "typed line") == 2), box.Text);
            // The console's private process field is read, so the next step can compare processes.
            Process first = Ui.Get<Process>(console, "process");

            // Starting the second cat ends the first process and replaces it with a new one that
            // is still running.
            buttons[1].PerformClick();
            Assert.True(Tool.Until(() => first.HasExited));
            Assert.NotSame(first, Ui.Get<Process>(console, "process"));
            Assert.False(Ui.Get<Process>(console, "process").HasExited);
            form.Close();

            // A new form rebuilds both buttons from programs.txt.
            form = Ui.Start();
            Assert.Equal(2, Ui.Get<ToolStrip>(form, "toolSCMDT").Items.Cast<ToolStripItem>().Count(b => b.Text == "cat"));
            form.Close();
        }

        [Fact]
        public void ExtendAddsEditsAndRemovesExternalTools()
        {
            Form1 form = Ui.Start();
            Ui.Click(form, "NewFile");
            Ui.Current(form).Editor.Text = "some text";
            ToolStripDropDownButton apps = Ui.Get<ToolStripDropDownButton>(form, "toolStripDropDownExe");
            // With no tools stored, the tool drop-down is hidden.
            Assert.False(apps.Visible);

            // The dialog gets a display name and an application, then adds the entry and confirms;
            // running it sends the editor text to cat, and the output lands in the notifications.
            Ui.OnDialog(d =>
            {
                Tool.Field<TextBox>(d, "display").Text = "Cat";
                Tool.Field<TextBox>(d, "application").Text = "/bin/cat";
                Ui.Press(d, "Add");
                Ui.Press(d, "OK");
            });
            Ui.Click(form, "toolSEXEC");
            Tool.Item(apps, "Cat").PerformClick();
            Assert.Contains("some text", Tool.Notes(form));

            // Editing entry 0 switches its target to EDITOR and its program to sed, which
            // upper-cases a to f; the name Cat stays, so the menu keeps one item.
            Ui.OnDialog(d =>
            {
                Tool.Field<ListBox>(d, "list").SelectedIndex = 0;
                Tool.Field<ComboBox>(d, "target").SelectedItem = RapierProcess.OUTARGET.EDITOR;
                Tool.Field<TextBox>(d, "application").Text = "/bin/sed";
                Tool.Field<TextBox>(d, "arguments").Text = "y/abcdef/ABCDEF/";
                Ui.Press(d, "Update");
                Ui.Press(d, "OK");
            });
            Ui.Click(form, "toolSEXEC");
            Assert.Single(apps.DropDownItems);
            Ui.Current(form).Editor.Text = "abc";
            Tool.Item(apps, "Cat").PerformClick();
            Assert.Equal("ABC", Ui.Current(form).Editor.Text);
            // With the selection from 4 to 7, only "def" is sent and replaced, giving "abc DEF".
            Ui.Current(form).Editor.Text = "abc def";
            Ui.Current(form).Editor.SetSelection(7, 4);
            Tool.Item(apps, "Cat").PerformClick();
            Assert.Equal("abc DEF", Ui.Current(form).Editor.Text);
            // The edit is also held in the shared CoProcess store.
            Assert.Equal(RapierProcess.OUTARGET.EDITOR, CoProcess.Instance().ProcesDictionary["Cat"].Target);

            Ui.OnDialog(d =>
            {
                Tool.Field<ListBox>(d, "list").SelectedIndex = 0;
                Ui.Press(d, "Remove");
                Ui.Press(d, "OK");
            });
            Ui.Click(form, "toolSEXEC");
            // Removing the only tool hides the drop-down again.
            Assert.False(apps.Visible);
            Ui.Current(form).Saved = true;
            form.Close();
        }

        [Fact]
        public void PluginMenuRunsMethodsOnTheText()
        {
            string plugins = Path.Combine(Application.StartupPath, "plugins");
            Directory.CreateDirectory(plugins);
            try
            {
                // The library holds two static methods taking the text; Shout returns true and its
                // result replaces the editor text, while Count returns false and its result goes
                // to the notifications. The menu is named after the dll file.
                Tool.Compile("public static class Text { public static wEditor.Form1.Result Shout(string t) { return new wEditor.Form1.Result(true, t.ToUpper()); }"
                    + " public static wEditor.Form1.Result Count(string t) { return new wEditor.Form1.Result(false, t.Length + \" chars\"); } }", Path.Combine(plugins, "TextTools.dll"));
                Form1 form = Ui.Start();
                ToolStripDropDownButton plugTools = Ui.Get<ToolStripDropDownButton>(form, "PlugTools");
                Assert.Contains(plugTools, Ui.Get<ToolStrip>(form, "MenuStrip").Items.Cast<ToolStripItem>());
                ToolStripMenuItem menu = (ToolStripMenuItem)Tool.Item(plugTools, "TextTools");
                Ui.Click(form, "NewFile");
                Ui.Current(form).Editor.Text = "abc";
                Tool.Item(menu, "Count").PerformClick();
                Assert.Contains("3 chars", Tool.Notes(form));
                Tool.Item(menu, "Shout").PerformClick();
                Assert.Equal("ABC", Ui.Current(form).Editor.Text);
                Ui.Current(form).Saved = true;
                form.Close();
            }
            finally
            {
                // The folder is deleted even if the test fails, so later forms load no plugin.
                Directory.Delete(plugins, true);
            }
        }

        [Fact]
        public void ProjectsPanelOpensFilesAndMakesNewOnes()
        {
            string projects = Tool.Dir("projects");
            File.WriteAllText(Path.Combine(projects, "page.html"), "<p>page</p>");
            // The setting is made before the form starts, so the projects panel is shown and lists
            // the folder.
            Settings.Default.projectsfolder = projects;
            Form1 form = Ui.Start();
            Assert.False(Ui.Get<SplitContainer>(form, "splitContainer8").Panel2Collapsed);
            ListBox viewer = Ui.Get<ListBox>(form, "ProjectViewer");
            // The row of page.html is located, and a left double-click (clicks = 2) inside it is
            // raised by reflection, which opens the file.
            int index = viewer.Items.Cast<LocalFile>().ToList().FindIndex(f => f.NOME == "page.html");
            System.Drawing.Rectangle row = viewer.GetItemRectangle(index);
            typeof(Control).GetMethod("OnMouseDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(viewer, new object[] { new MouseEventArgs(MouseButtons.Left, 2, row.X + 5, row.Y + 5, 0) });
            Assert.Equal("<p>page</p>", Ui.Current(form).Editor.Text);

            // The new-file dialog's single TextBox gets the name; the file must appear in the
            // projects folder and in the panel list.
            Ui.OnDialog(d => { d.Controls.OfType<TextBox>().Single().Text = "made.php"; Ui.Press(d, "OK"); });
            Ui.Click(form, "toolStripButton9");
            Assert.True(File.Exists(Path.Combine(projects, "made.php")));
            Assert.Contains(viewer.Items.Cast<LocalFile>(), f => f.NOME == "made.php");
            form.Close();
        }

        [Fact]
        public void SvnCheckoutGoesIntoTheProjectsFolder()
        {
            string work = Tool.Dir("svn");
            string projects = Path.Combine(work, "projects");
            Directory.CreateDirectory(Path.Combine(work, "import"));
            File.WriteAllText(Path.Combine(work, "import", "index.php"), "<?php echo 1;");
            Process.Start("svnadmin", "create \"" + work + "/repo\"").WaitForExit();
            Process.Start("svn", "import -q -m init \"" + work + "/import\" file://" + work + "/repo").WaitForExit();
            Settings.Default.projectsfolder = projects;
            Settings.Default.SVNApp = AppDomain.CurrentDomain.BaseDirectory;
            Form1 form = Ui.Start();
            // The checkout dialog gets the URL and the folder name site; the files must land in
            // projects/site, and the panel must list the projects root.
            Ui.OnDialog(d =>
            {
                Tool.Field<TextBox>(d, "url").Text = "file://" + work + "/repo";
                Tool.Field<TextBox>(d, "folder").Text = "site";
                Ui.Press(d, "Checkout");
            });
            Ui.Click(form, "GETSVN");
            Assert.Equal("<?php echo 1;", File.ReadAllText(Path.Combine(projects, "site", "index.php")));
            Assert.Contains(Ui.Get<ListBox>(form, "ProjectViewer").Items.Cast<LocalFile>(), f => f.DISPLAY == "Projects" && f.ROOTNOME == projects);
            form.Close();
        }

        [Fact]
        public void UpdateCheckShowsANewerVersionAndStartsIt()
        {
            string site = Tool.Dir("site");
            string marker = Path.Combine(site, "started.txt");
            // version.txt holds 9.9 with a trailing newline, and the compiled wEditorSetup.exe
            // writes the marker when run.
            File.WriteAllText(Path.Combine(site, "version.txt"), "9.9\n");
            Tool.Compile("public static class Setup { public static void Main() { System.IO.File.WriteAllText(@\"" + marker + "\", \"setup\"); } }", Path.Combine(site, "wEditorSetup.exe"), true);
            Tool.CheckUpdate(site, form =>
            {
                Assert.Equal("Update to version 9.9", Ui.Get<ToolStripItem>(form, "toolStripDoUpdate").Text);
                Assert.Equal("Rapier Editor 9.9", Ui.Get<NotifyIcon>(form, "RapNotify").BalloonTipTitle);
                // Clicking the update item must run wEditorSetup.exe from the site; the wait ends
                // when its marker exists.
                Ui.Click(form, "toolStripDoUpdate");
                Assert.True(Tool.Until(() => File.Exists(marker)));
            });
        }

        [Fact]
        public void OptionsAboutAndStatusBarLink()
        {
            // spot.sh writes a marker file, and its path is saved as spotclick so that toolSpot
            // runs it.
            string marker = Path.Combine(Tool.Dir("spot"), "clicked.txt");
            string script = Path.Combine(Path.GetDirectoryName(marker), "spot.sh");
            File.WriteAllText(script, "#!/bin/sh\necho clicked > \"" + marker + "\"\n");
            Process.Start("chmod", "+x \"" + script + "\"").WaitForExit();
            Form1 form = Ui.Start();
            Ui.OnDialog(d =>
            {
                Tool.Field<TextBox>(d, "phpfolder").Text = "/usr/bin";
                Tool.Field<TextBox>(d, "dbhost").Text = "db.local";
                Tool.Field<TextBox>(d, "spotclick").Text = script;
                Ui.Press(d, "Save");
            });
            Ui.Click(form, "ModeChanger");
            // Reload rereads the stored settings, so the asserts see what the dialog's Save wrote.
            Settings.Default.Reload();
            Assert.Equal("/usr/bin", Settings.Default.phpfolder);
            Assert.Equal("db.local", Settings.Default.dbhost);

            Ui.Click(form, "toolSpot");
            Assert.True(Tool.Until(() => File.Exists(marker)));

            string version = null, site = null;
            // The about dialog's version label and site link are read before OK closes it; the
            // label must begin with SoftwVersion.
            Ui.OnDialog(d => { version = Tool.Field<Label>(d, "version").Text; site = Tool.Field<LinkLabel>(d, "site").Text; Ui.Press(d, "OK"); });
            Ui.Click(form, "toolStripButton8");
            Assert.StartsWith(form.SoftwVersion, version);
            Assert.Equal("http://127.0.0.1:8000/", site);
            form.Close();
        }
    }
}
