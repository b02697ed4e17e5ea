using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> The rules the tools rest on: the tool store, plugin loading and version comparison. </summary>
    public class ToolRuleTests
    {
        public ToolRuleTests()
        {
            Ui.Reset();
            File.Delete(Path.Combine(Application.StartupPath, "processes.xml"));
        }

        /// <summary>
        /// FILE hands over a temp file holding the text, TEXT the text itself; the output goes to
        /// the notifications or replaces the whole editor text. No selection sends the whole text.
        /// </summary>
        [Theory]
        [InlineData("/bin/cat", RapierProcess.PROCESSOMODE.FILE, RapierProcess.OUTARGET.MESSAGES, 0, "one two", "one two")]
        [InlineData("/bin/echo", RapierProcess.PROCESSOMODE.TEXT, RapierProcess.OUTARGET.MESSAGES, 3, "one two", "one")]
        [InlineData("/bin/echo", RapierProcess.PROCESSOMODE.TEXT, RapierProcess.OUTARGET.EDITOR, 3, "one", "one")]
        [InlineData("/bin/cat", RapierProcess.PROCESSOMODE.FILE, RapierProcess.OUTARGET.EDITOR, 3, "one", "one")]
        public void ToolModesAndTargets(string app, RapierProcess.PROCESSOMODE mode, RapierProcess.OUTARGET target, int selected, string sent, string expected)
        {
            CoProcess store = CoProcess.Instance();
            store.ProcesDictionary.Clear();
            store.ProcesDictionary["Tool"] = new RapierProcess { Display = "Tool", Application = app, Mode = mode, Target = target };
            store.Save();
            Form1 form = Ui.Start();
            Ui.Call(form, "LOADPROCESSCO");
            ToolStripDropDownButton apps = Ui.Get<ToolStripDropDownButton>(form, "toolStripDropDownExe");
            Assert.Single(apps.DropDownItems);
            Ui.Click(form, "NewFile");
            ScintillaNET.Scintilla editor = Ui.Current(form).Editor;
            editor.Text = sent;
            editor.SetSelection(selected, 0);
            Tool.Item(apps, "Tool").PerformClick();
            if (target == RapierProcess.OUTARGET.MESSAGES)
            {
                Assert.Equal(expected, Tool.Notes(form).Trim());
                Assert.Equal(sent, editor.Text);
            }
            else Assert.Equal(expected, editor.Text.Trim());
            Ui.Current(form).Saved = true;
            form.Close();
        }

        /// <summary>
        /// Each .NET assembly in plugins gets a menu of its public static methods; other .dll
        /// files are skipped; with no plugin menu the Plugins button is removed.
        /// </summary>
        [Theory]
        [InlineData("", "")]
        [InlineData("junk", "")]
        [InlineData("junk good", "good:A,B")]
        [InlineData("good other", "good:A,B other:A,B")]
        public void PluginLoading(string files, string menus)
        {
            string plugins = Path.Combine(Application.StartupPath, "plugins");
            Directory.CreateDirectory(plugins);
            try
            {
                foreach (string name in files.Split(new[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries))
                {
                    if (name == "junk") File.WriteAllText(Path.Combine(plugins, "junk.dll"), "not an assembly");
                    else Tool.Compile("public class P { public static string A(string t) { return t; } public static string B(string t) { return t; } private static void C() { } public void D() { } }", Path.Combine(plugins, name + ".dll"));
                }
                Form1 form = Ui.Start();
                ToolStripDropDownButton plugTools = Ui.Get<ToolStripDropDownButton>(form, "PlugTools");
                string found = string.Join(" ", plugTools.DropDownItems.Cast<ToolStripMenuItem>().OrderBy(m => m.Text)
                    .Select(m => m.Text + ":" + string.Join(",", m.DropDownItems.Cast<ToolStripItem>().Select(i => i.Text).OrderBy(t => t))));
                Assert.Equal(menus, found);
                Assert.Equal(menus != "", Ui.Get<ToolStrip>(form, "MenuStrip").Items.Contains(plugTools));
                form.Close();
            }
            finally
            {
                Directory.Delete(plugins, true);
            }
        }

        /// <summary>
        /// The published version is compared as a version with SoftwVersion (1.0): only a newer
        /// one offers the update; an unreadable or missing version gives the error message.
        /// </summary>
        [Theory]
        [InlineData("1.1", "Update to version 1.1", "")]
        [InlineData("10.0", "Update to version 10.0", "")]
        [InlineData("1.0", "", "Rapier Editor 1.0 is up to date.")]
        [InlineData("0.9.5", "", "Rapier Editor 1.0 is up to date.")]
        [InlineData("next", "", "Cannot check for update")]
        [InlineData(null, "", "Cannot check for update")]
        public void VersionComparison(string published, string offer, string message)
        {
            string site = Tool.Dir("versions");
            if (published != null) File.WriteAllText(Path.Combine(site, "version.txt"), published);
            Tool.CheckUpdate(site, form =>
            {
                Assert.Equal(offer, Ui.Get<ToolStripItem>(form, "toolStripDoUpdate").Text);
                Assert.StartsWith(message, Tool.Notes(form));
            });
        }
    }
}
