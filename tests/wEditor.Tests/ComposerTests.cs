/*
 * Drives Form1's composer panel through its menu items and checks what passes between the
 * Scintilla editor and the HtmlEditor body. The first test toggles the panel, sends a selection
 * over, brings it back formatted and clears it. The second checks that a database cell tab follows
 * edits from whichever side holds focus.
 */
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace wEditor.Tests
{
    /// <summary>
    /// The composer's jobs through Form1. The browser here has no engine, so the composer keeps
    /// its body as text: what the code side sends and reads back runs as on Windows.
    /// </summary>
    public class ComposerTests
    {
        public ComposerTests()
        {
            Ui.Reset();
        }

        private static string Lines(string text)
        {
            return text.Replace("\r\n", "\n");
        }

        [Fact]
        public void ShowHideCodeToComposerAndBack()
        {
            string file = Ui.TempFile("composer.html", "<div>\n  <p>hi <b>you</b></p>\n</div>");
            Form1 form = Ui.Start(file);
            SplitContainer split = Ui.Get<SplitContainer>(form, "splitContainer2");
            HtmlEditor composer = Ui.Get<HtmlEditor>(form, "htmlEditor1");
            // One click must flip both the panel and the stored setting. A second click reopens a
            // panel that the first click closed, so the later steps find it open.
            bool closed = split.Panel2Collapsed;
            Ui.Click(form, "COMPSHOW");
            Assert.Equal(!closed, split.Panel2Collapsed);
            Assert.Equal(!closed, Settings.Default.HtmlEditorClosed);
            if (!closed) Ui.Click(form, "COMPSHOW");

            ScintillaNET.Scintilla editor = Ui.Current(form).Editor;
            // Offsets 6 to 28 cover the 22 characters "  <p>hi <b>you</b></p>" after the 6 of
            // "<div>\n", which is exactly what the composer is expected to receive.
            editor.SetSel(6, 28);
            Ui.Click(form, "TOHTML");
            Assert.False(split.Panel2Collapsed);
            Assert.Equal("  <p>hi <b>you</b></p>", composer.BodyHTML);

            Ui.Click(form, "TOEDITO");
            // Coming back, the fragment is expected reformatted, with tabs added after the line's
            // own two-space indent, in place of the selection. The outer div survives and the
            // selection starts at the new text.
            Assert.StartsWith("<div>\n  <p>\n  \thi\n  \t<b>\n  \t\tyou\n  \t</b>\n  </p>\n", Lines(editor.Text));
            Assert.EndsWith("</div>", editor.Text);
            Assert.StartsWith("  <p>", editor.SelectedText);

            Ui.Click(form, "CLEAN");
            Assert.Equal("", composer.BodyHTML);
            Ui.Current(form).Saved = true;
            form.Close();
        }

        [Fact]
        public void DatabaseTabFollowsTheComposerAndTheCode()
        {
            Form1 form = Ui.Start();
            form.EditCELL(0, 1, new Extended.Database.SqlColum { NAME = "body" }, "<p>cell</p>");
            HtmlEditor composer = Ui.Get<HtmlEditor>(form, "htmlEditor1");
            ScintillaNET.Scintilla editor = Ui.Current(form).Editor;
            if (Ui.Get<SplitContainer>(form, "splitContainer2").Panel2Collapsed) Ui.Click(form, "COMPSHOW");

            editor.Focus();
            Ui.Pump();
            editor.Text = "<p>typed</p>";
            // The composer's copy of the editor text shows up only as messages are pumped, so the
            // loop pumps up to 100 times until the body matches.
            for (int i = 0; i < 100 && composer.BodyHTML != "<p>typed</p>"; i++) Ui.Pump();
            Assert.Equal("<p>typed</p>", composer.BodyHTML);

            form.ActiveControl = composer.WebBrowser;
            for (int i = 0; i < 100 && !composer.ContainsFocus; i++) { form.Activate(); composer.WebBrowser.Focus(); Ui.Pump(); }
            Assert.True(composer.ContainsFocus);
            // An edit in the composer: the engine would raise UpdateUI as its selection moves.
            composer.BodyHTML = "<h1>made</h1>";
            typeof(HtmlEditor).GetMethod("OnUpdateUI", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(composer, null);
            for (int i = 0; i < 100 && editor.Text == "<p>typed</p>"; i++) Ui.Pump();
            Assert.Equal("<h1>\n\tmade\n</h1>\n", Lines(editor.Text));
            Ui.Current(form).Saved = true;
            form.Close();
        }
    }
}
