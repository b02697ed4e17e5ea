/*
 * Checks the rules that tab handling rests on, each test starting a fresh form. The tests cover
 * which paths open a tab, how edits set and clear a tab's unsaved mark and its star suffix, and
 * what each answer to the close prompt does to the window and the file. They also check how the
 * recent list is ordered, capped at ten and pruned of deleted files.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> The rules the tabs rest on: which files open, the unsaved state, the recent list. </summary>
    public class TabRuleTests
    {
        public TabRuleTests()
        {
            Ui.Reset();
        }

        /// <summary>
        /// An .exe and a deleted file are both refused, each giving one notification and no tab;
        /// the same .php opened twice yields one tab.
        /// </summary>
        [Theory]
        [InlineData("tool.exe", true, 1, 0)]
        [InlineData("gone.html", false, 1, 0)]
        [InlineData("twice.php", true, 2, 1)]
        public void OnlyExistingFilesOfKnownTypesOpenOnce(string name, bool exists, int times, int tabs)
        {
            string path = Ui.TempFile(name, "x");
            if (!exists) File.Delete(path);
            Form1 form = Ui.Start();
            for (int i = 0; i < times; i++) Ui.Call(form, "OpenFileCMD", path);
            Assert.Equal(tabs, Ui.Tabs(form).Length);
            // Ties the notification count to the tab count: exactly one note when nothing opened,
            // and not exactly one otherwise.
            Assert.Equal(tabs == 0, Ui.Get<ListBox>(form, "notifyList").Items.Count == 1);
            form.Close();
        }

        [Fact]
        public void ChangesMarkTheTabUntilSavedOrUndone()
        {
            string path = Ui.TempFile("state.html", "one");
            Form1 form = Ui.Start(path);
            Extended.TsFile tab = Ui.Current(form);
            Assert.True(tab.Saved);
            tab.Editor.Text = "two";
            // An edit clears Saved and appends " *" to the tab text; Undo back to the loaded text
            // restores both.
            Assert.False(tab.Saved);
            Assert.Equal("state.html *", tab.Text);
            Ui.Click(form, "Undo");
            Assert.True(tab.Saved);
            Assert.Equal("state.html", tab.Text);
            // Redo re-applies "two", and saving writes it and sets the mark again.
            Ui.Click(form, "Redo");
            Ui.Click(form, "DiskSave");
            Assert.True(tab.Saved);
            Assert.Equal("two", File.ReadAllText(path));
            form.Close();
        }

        [Theory]
        [InlineData("Cancel", false, "one")]
        [InlineData("No", true, "one")]
        [InlineData("Yes", true, "two")]
        public void ClosingTheWindowAsksAboutChangedTabs(string answer, bool closed, string onDisk)
        {
            string path = Ui.TempFile("closing.html", "one");
            Form1 form = Ui.Start(path);
            Ui.Current(form).Editor.Text = "two";
            // Cancel keeps the window and the file, No closes without writing, and Yes writes
            // "two" and then closes.
            Ui.OnDialog(d => Ui.Press(d, answer));
            form.Close();
            Ui.Pump();
            // Closed counts as either disposed or hidden.
            Assert.Equal(closed, form.IsDisposed || !form.Visible);
            Assert.Equal(onDisk, File.ReadAllText(path));
            if (!closed)
            {
                // When Cancel kept the window, the tab is marked saved so that the second Close
                // goes through without asking.
                Ui.Current(form).Saved = true;
                form.Close();
            }
        }

        [Fact]
        public void RecentKeepsTheTenLatestFilesNewestFirst()
        {
            // Twelve files r1 to r12 open in order; closing the others and then the current tab
            // puts them all in the recent list, and reopening r6 moves it to the front.
            string[] files = Enumerable.Range(1, 12).Select(i => Ui.TempFile("r" + i + ".txt", "")).ToArray();
            Form1 form = Ui.Start(files);
            Ui.Click(form, "chiToolStripMenuItem");
            Ui.Click(form, "chiudiToolStripMenuItem");
            Ui.Call(form, "OpenFileCMD", files[5]);
            string[] recent = Ui.Get<ToolStripDropDownButton>(form, "NewOpen").DropDownItems.Cast<ToolStripItem>().Select(i => i.Text).ToArray();
            // r6 comes first, then r12 down to r7, then r5 to r3; r2 and r1 drop off because the
            // list holds ten.
            Assert.Equal(new[] { files[5], files[11], files[10], files[9], files[8], files[7], files[6], files[4], files[3], files[2] }, recent);
            form.Close();
        }

        [Fact]
        public void RecentDropsFilesThatNoLongerExist()
        {
            string kept = Ui.TempFile("kept.html", "");
            string gone = Ui.TempFile("gone-later.html", "");
            // The first form records both files; after one of them is deleted, the next form lists
            // only kept.
            Ui.Start(kept, gone).Close();
            File.Delete(gone);
            Form1 form = Ui.Start();
            Assert.Equal(new[] { kept }, Ui.Get<ToolStripDropDownButton>(form, "NewOpen").DropDownItems.Cast<ToolStripItem>().Select(i => i.Text));
            form.Close();
        }
    }
}
