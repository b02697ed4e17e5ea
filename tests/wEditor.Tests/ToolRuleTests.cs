using System.IO;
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
        /// A .dll in plugins that is no .NET assembly is skipped; with no plugin menu the Plugins
        /// button is removed.
        /// </summary>
        [Fact]
        public void PluginLoading()
        {
            string plugins = Path.Combine(Application.StartupPath, "plugins");
            Directory.CreateDirectory(plugins);
            try
            {
                File.WriteAllText(Path.Combine(plugins, "junk.dll"), "not an assembly");
                Form1 form = Ui.Start();
                ToolStripDropDownButton plugTools = Ui.Get<ToolStripDropDownButton>(form, "PlugTools");
                Assert.Empty(plugTools.DropDownItems);
                Assert.False(Ui.Get<ToolStrip>(form, "MenuStrip").Items.Contains(plugTools));
                form.Close();
            }
            finally
            {
                Directory.Delete(plugins, true);
            }
        }

        /// <summary>
        /// A version not newer than SoftwVersion (1.0) offers no update; a missing version gives
        /// the error message.
        /// </summary>
        [Theory]
        [InlineData("1.0", "Rapier Editor 1.0 is up to date.")]
        [InlineData(null, "Cannot check for update")]
        public void VersionComparison(string published, string message)
        {
            string site = Tool.Dir("versions");
            if (published != null) File.WriteAllText(Path.Combine(site, "version.txt"), published);
            Tool.CheckUpdate(site, form =>
            {
                Assert.Equal("", Ui.Get<ToolStripItem>(form, "toolStripDoUpdate").Text);
                Assert.StartsWith(message, Tool.Notes(form));
            });
        }
    }
}
