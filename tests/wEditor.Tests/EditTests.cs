/*
 * Runs each editing tool of Form1 the way a user would and checks the Scintilla editor, lists and
 * panels afterwards. It either clicks a named control or calls a private handler by name through
 * the Ui helper. Every test uses the same cycle: Open writes a temporary file, starts a form on it
 * and returns the editor of its tab. The test then acts and asserts, and Close marks every tab
 * saved before closing the window. Within a test the steps depend on each other, because later
 * assertions check text produced by earlier clicks.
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
    /// <summary> One test per editing tool, run through Form1 as the program builds it. </summary>
    public class EditTests
    {
        /// <summary>
        /// xUnit builds a new instance for every test, so this runs before each one. Deleting the
        /// snippet store makes the snippet list start empty, which the Assert.Empty in
        /// SnippetsAreSavedFilteredAndRemoved relies on.
        /// </summary>
        public EditTests()
        {
            Ui.Reset();
            File.Delete(Extended.Snipsets.Instance().FileName);
        }

        /// <summary>
        /// The file name's extension matters to the tests. For example, snip.css gives snippets the
        /// css language, and tips.html gets no call tip at all.
        /// </summary>
        private static Scintilla Open(out Form1 form, string name, string text)
        {
            form = Ui.Start(Ui.TempFile(name, text));
            return Ui.Current(form).Editor;
        }

        /// <summary> Closes the window without the question about changed tabs. </summary>
        private static void Close(Form1 form)
        {
            // Without this, form.Close would stop at the changed-tabs question, and nobody in a
            // test run can answer it.
            foreach (Extended.TsFile tab in Ui.Tabs(form)) tab.Saved = true;
            form.Close();
        }

        [Fact]
        public void ToolbarSearchAndFindReplaceWindow()
        {
            Form1 form;
            // The positions in this text are: "Cat" at 3–5, "cat" at 7–9, "CAT" at 11–13 and "dog"
            // at 15–17.
            Scintilla editor = Open(out form, "find.html", "<p>Cat cat CAT dog</p>");
            Ghostbox box = Ui.Get<Ghostbox>(form, "ghostbox1");
            box.Text = "cat";
            // Return in the toolbar box starts the search. The match lands on 7, not on "Cat" at
            // 3, so the match is case-exact. The searched word is also kept in the box's drop-down
            // history.
            Ui.Call(form, "Ghostbox1_KeyDown", box, new KeyEventArgs(Keys.Return));
            Assert.Equal(7, editor.SelectionStart);
            Assert.Equal("cat", editor.SelectedText);
            Assert.Contains("cat", box.Items.Cast<string>());

            // Selects "dog" (15–18) before the find window opens.
            editor.SetSel(15, 18);
            Ui.Click(form, "FindButton");
            GhostReplace window = Ui.Get<GhostReplace>(form, "FindeForm");
            Assert.True(window.Visible);
            Ui.Get<CheckBox>(window, "igorecase").Checked = false;
            Ui.Get<GhostNormbox>(window, "tofind").Text = "cat";
            // With ignore-case off, only the lower-case "cat" counts, so the status reads 1 of 1.
            Ui.Get<Button>(window, "Fnext").PerformClick();
            Assert.Equal(" Result 1 / 1", Ui.Get<ToolStripStatusLabel>(window, "toolSlab").Text);
            Ui.Get<GhostNormbox>(window, "toreplace").Text = "fox";
            Ui.Get<Button>(window, "repthis").PerformClick();
            Assert.Equal("<p>Cat fox CAT dog</p>", editor.Text);

            // In regex mode, [A-Z]\w+ matches "Cat" and "CAT" but not "fox" or "p". $0 puts each
            // whole match inside angle brackets, which gives the count of 2.
            Ui.Get<CheckBox>(window, "regexp").Checked = true;
            Ui.Get<GhostNormbox>(window, "tofind").Text = "[A-Z]\\w+";
            Ui.Get<GhostNormbox>(window, "toreplace").Text = "<$0>";
            Ui.Get<Button>(window, "repall").PerformClick();
            Assert.Equal("Replaced 2 times", Ui.Get<ToolStripStatusLabel>(window, "toolSlab").Text);
            Assert.Equal("<p><Cat> fox <CAT> dog</p>", editor.Text);
            // Clicking the toolbar button again while the window is shown leaves it visible.
            Ui.Click(form, "FindButton");
            Assert.True(window.Visible);
            editor.SetSel(0, 0);
            // The window is only hidden, so Visible can still be read afterwards. SelectionEnd
            // stays 0, which shows that closing the window does not move the editor's selection.
            window.Close();
            Assert.False(window.Visible);
            Assert.Equal(0, editor.SelectionEnd);
            Close(form);
        }

        [Fact]
        public void BeautifyCompressUncommentAndTagCase()
        {
            Form1 form;
            Scintilla editor = Open(out form, "beauty.html", "<div><p>Hi</p><!-- note --><br></div>");
            Ui.Click(form, "BeautyIT");
            // On a platform whose NewLine is "\n", Replace turns it into "\r\n", so the expected
            // string holds there too. When NewLine is already "\r\n" it changes nothing. Beautify
            // indents with one tab per level and ends with a line break.
            Assert.Equal("<div>\r\n\t<p>\r\n\t\tHi\r\n\t</p>\r\n\t<!-- note -->\r\n\t<br>\r\n</div>\r\n", editor.Text.Replace(Environment.NewLine, "\r\n"));

            Ui.Click(form, "toolStripUNCOMM");
            Assert.DoesNotContain("note", editor.Text);
            // After the comment is removed, compression drops the whitespace between tags. The
            // line breaks and tabs around the text "Hi" become single spaces.
            Ui.Click(form, "MinimizeSel");
            Assert.Equal("<div><p> Hi </p><br></div>", editor.Text);

            Ui.Click(form, "UpperCaps");
            // Only the tag names change case; the text " Hi " is left as it is.
            Assert.Equal("<DIV><P> Hi </P><BR></DIV>", editor.Text);
            Ui.Click(form, "SmallCaps");
            Assert.Equal("<div><p> Hi </p><br></div>", editor.Text);

            // Collecting the script and PHP blocks without reformatting them.
            Func<string, int[]> starts = name => ((System.Collections.IEnumerable)typeof(Form1).GetMethod(name, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null, new[] { typeof(bool) }, null)
                .Invoke(form, new object[] { false })).Cast<object>().Select(b => (int)b.GetType().GetProperty("_start").GetValue(b)).ToArray();
            // The starts function calls the private bool overload with false and reads each
            // block's _start property. The opening script tag is 31 characters long, so the script
            // block starts right after it at 31. The script line ends at 44 with "\n", so the
            // "<?php" block is reported at its own first character, 45.
            editor.Text = "<script type=\"text/javascript\">x();</script>\n<?php\nx();\n?>";
            Assert.Equal(new[] { 31 }, starts("BeaJSBLOCK"));
            Assert.Equal(new[] { 45 }, starts("BeaPHPBLOCK"));
            Close(form);
        }

        /// <summary>
        /// Each row gives a file name whose extension picks the language, the source text, and the
        /// expected lines joined by "|".
        /// </summary>
        [Theory]
        [InlineData("b.css", "a{color:red;margin:0}b{x:1}", "a{|\tcolor:red;|margin:0}|b{|x:1}")]
        [InlineData("b.js", "function f(a){if(a){return 1;}return 2;}", "function f(a){|\tif(a){|\t\treturn 1;|\t}return 2;|}")]
        [InlineData("b.php", "<?php\nfunction f($a){if($a){return 1;}return 2;}\n?>", "<?php|\t function f($a){|\t\tif($a){|\t\t\treturn 1;|\t\t}|\t\treturn 2;|\t}|?>")]
        [InlineData("c.html", "<b><b><b><b><SCRIPT type=\"text/javascript\">x();</SCRIPT></b></b></b></b>", "<b>|\t<b>|\t\t<b>|\t\t\t<b>|\t\t\t\t<SCRIPT type=\"text/javascript\">x();|</SCRIPT>|\t\t\t</b>|\t\t</b>|\t</b>|</b>")]
        [InlineData("d.html", "<div><style type=\"text/css\" media=\"all\">\na{color:red}\n</style></div>", "<div>|\t<style type=\"text/css\" media=\"all\">|\t\t\t\t\t\ta{|\t\t\t\t\t\tcolor:red}|</style>|</div>")]
        [InlineData("e.html", "<div><style>p{x:1}</style><style type=\"text/css\">\na{color:red}\n</style></div>", "<div>|\t<style>p{x:1}</style>|\t<style type=\"text/css\">|\t\t\t\ta{|\t\t\t\tcolor:red}|</style>|</div>")]
        [InlineData("f.html", "<?xml version=\"1.0\"?>\n<div>\n<?php\nif($a){x();}\n?></div>", "<?xml version=\"1.0\"?>|<div>|\t<?php|\t if($a){|\t\tx();|\t}|?>|</div>")]
        public void BeautifyCssJsAndPhp(string name, string text, string lines)
        {
            Form1 form;
            Scintilla editor = Open(out form, name, text);
            Ui.Click(form, "BeautyIT");
            // Splitting on both '\r' and '\n' leaves empty strings between CRLF pairs. The Where
            // drops these and any blank lines, and TrimEnd ignores trailing spaces, so only the
            // content and the leading tabs of each line are compared.
            Assert.Equal(lines, string.Join("|", editor.Text.Split('\r', '\n').Select(l => l.TrimEnd()).Where(l => l != "")));
            Close(form);
        }

        [Fact]
        public void InsertToolbarsWrapInsertAndAsk()
        {
            Form1 form;
            Scintilla editor = Open(out form, "insert.html", "word");
            editor.SetSel(0, 4);
            // With "word" selected, the bold tool wraps the selection in upper-case STRONG tags.
            Ui.Click(form, "textBold");
            Assert.Equal("<STRONG>word</STRONG>", editor.Text);

            editor.GotoPosition(editor.TextLength);
            // With no selection and the caret at the end, H1 and the 8/4 column tool append their
            // tags with &nbsp; inside.
            Ui.Click(form, "textH1");
            Assert.EndsWith("<h1>&nbsp;</h1>", editor.Text);
            Ui.Click(form, "F84");
            Assert.EndsWith("<div class=\"col-md-8\">&nbsp;</div><div class=\"col-md-4\">&nbsp;</div>", editor.Text);

            editor.Text = "";
            // On empty text, the div tool inserts an empty DIV pair with nothing between the tags.
            Ui.Click(form, "textDiv");
            Assert.Equal("<DIV></DIV>", editor.Text);

            // The email and link tools show a modal question. The handler must be queued before
            // the click, because the click does not return until the dialog closes. The handler
            // fills the first TextBox and presses OK.
            Ui.OnDialog(d => { d.Controls.OfType<TextBox>().First().Text = "me@example.com"; Ui.Press(d, "OK"); });
            editor.Text = "";
            Ui.Click(form, "textEmail");
            Assert.Equal("<a href=\"mailto:me@example.com\">me@example.com</a>", editor.Text);

            Ui.OnDialog(d => { d.Controls.OfType<TextBox>().First().Text = "https://example.com/"; Ui.Press(d, "OK"); });
            editor.Text = "";
            Ui.Click(form, "textLINK");
            Assert.Equal("<a href=\"https://example.com/\">https://example.com/</a>", editor.Text);
            Close(form);
        }

        [Fact]
        public void SnippetsAreSavedFilteredAndRemoved()
        {
            Form1 form;
            Scintilla editor = Open(out form, "snip.css", "a { color: red; }\nb { margin: 0; }");
            ListBox list = Ui.Get<ListBox>(form, "stringMan1");
            Assert.Empty(list.Items);
            // Selects "a { color: red; }" (0–17). The second rule starts after the "\n" at 17 and
            // runs from 18 to 34.
            editor.SetSel(0, 17);
            Ui.OnDialog(d => Ui.Press(d, "OK"));
            // The first snippet is added through the menu and the second through the SniAdd
            // button, so both ways are covered. Ui.Pump lets the menu's pending messages run
            // before the next step.
            Ui.Get<ToolStripItem>(form, "insertSnipsetToolStripMenuItem").PerformClick();
            Ui.Pump();
            editor.SetSel(18, 34);
            Ui.OnDialog(d => Ui.Press(d, "OK"));
            Ui.Click(form, "SniAdd");
            Assert.Equal(new[] { "a { color: red; }", "b { margin: 0; }" }, list.Items.Cast<Extended.StringMan.ItPan>().Select(i => i.ToStri));
            // The snippet takes its language from the css file it came from.
            Assert.Equal(Extended.Snipsets.LANGUAGE.css, ((Extended.StringMan.ItPan)list.Items[0]).lang);

            // "MARGIN" still finds "margin", so the filter ignores case.
            Ui.Get<ToolStripTextBox>(form, "SearchSnip").Text = "MARGIN";
            Ui.Pump();
            Assert.Equal("b { margin: 0; }", Assert.Single(list.Items.Cast<Extended.StringMan.ItPan>()).ToStri);
            list.SelectedIndex = 0;
            // Removing while the filter is active deletes the filtered snippet from the store, not
            // only from the view.
            Ui.Click(form, "SniRemove");
            Assert.Empty(list.Items);

            Ui.Get<ToolStripTextBox>(form, "SearchSnip").Text = "";
            Close(form);
            // A new form with no file reads the stored snippets again. Only the first snippet is
            // left, which shows that both the add and the remove were saved.
            form = Ui.Start();
            Assert.Equal("a { color: red; }", Assert.Single(Ui.Get<ListBox>(form, "stringMan1").Items.Cast<Extended.StringMan.ItPan>()).ToStri);
            // LeftToggle collapses the left pane of splitContainer5.
            Ui.Click(form, "LeftToggle");
            Assert.True(Ui.Get<SplitContainer>(form, "splitContainer5").Panel1Collapsed);
            Close(form);
        }

        [Fact]
        public void InspectorListsTheDocumentNames()
        {
            Form1 form;
            Open(out form, "inspect.php", "<div id=\"main\" class=\"box wide\"><?php function total($items) { return $items; } ?></div>");
            Ui.Click(form, "InspectoReload");
            ListBox list = Ui.Get<ListBox>(form, "stringMan2");
            // The list holds the id, each class, the PHP function name and its parameter, in
            // source order. "$items" appears twice in the source but is listed once.
            Assert.Equal(new[] { "main", "box", "wide", "total", "$items" }, list.Items.Cast<Extended.StringMan.ItPan>().Select(i => i.Text));
            // SetMultiSel switches the inspector list to MultiSimple selection.
            Ui.Click(form, "SetMultiSel");
            Assert.Equal(SelectionMode.MultiSimple, list.SelectionMode);
            Close(form);
        }

        [Fact]
        public void SeoAnalyzerReportsAndCorrects()
        {
            Form1 form;
            // The text has a duplicated id "a", two H1 tags, a link without a title, an image
            // without alt on the fourth line, and a title line.
            Scintilla editor = Open(out form, "seo.html", "<h1 id=\"a\">T</h1><h1>U</h1>\n<p id=\"a\">x</p><p id=\"b\">x</p>\n<a href=\"/y\" title=\"Y\">Y</a> <a href=\"/x\">Home</a>\n<img src=\"my_red-car.jpg\">\n<title>A page title that is some fifty-two characters long.</title>");
            Ui.Click(form, "SeoAnalys");
            string[] report = Ui.Get<ListBox>(form, "listBox1").Items.Cast<object>().Select(i => i.ToString()).ToArray();
            Assert.Contains("ID a IS DUPLICATED", report);
            Assert.Contains("You should use only one  H1 Tag, current: 2", report);
            Assert.Contains("A - missing attribute TITLE", report);
            Assert.Contains("IMG - missing attribute ALT", report);
            // Lines is zero-based, so Lines[3] is the image line. The annotation's wording differs
            // in case from the report entry.
            Assert.Equal("IMG - Missing attribute ALT", editor.Lines[3].AnnotationText);
            Assert.DoesNotContain(report, r => r.StartsWith("Title"));
            // seoAutoCC fills the missing title from the link text "Home". It fills alt from the
            // image file name, without the extension and with "_" and "-" turned into spaces:
            // "my_red-car.jpg" gives "my red car".
            Ui.Click(form, "seoAutoCC");
            Assert.Contains("<a href=\"/x\" title=\"Home\">Home</a>", editor.Text);
            Assert.Contains("alt=\"my red car\"", editor.Text);
            Close(form);
        }

        [Theory]
        [InlineData("<?php echo 1; ?>", "Your code look good !", Form1.Notify.SUCCESS)]
        [InlineData("<?php\necho 1\necho 2;\n", "Line: 3", Form1.Notify.DANGER)]
        public void CheckPhpWithDebianPhp(string code, string message, Form1.Notify level)
        {
            // Points the checker at the repository's stubs/php folder before the form reads the
            // setting. Settings.Default is shared by every test that runs later.
            Settings.Default.phpfolder = Ui.RepoPath("stubs", "php");
            Form1 form;
            Open(out form, "check.php", code);
            Ui.Click(form, "toolStripButton1");
            // Only the newest notification is checked, so earlier messages from opening the file
            // do not matter.
            Form1.NotifyMessage last = Ui.Get<ListBox>(form, "notifyList").Items.Cast<Form1.NotifyMessage>().Last();
            Assert.Contains(message, last.MESSAGE);
            Assert.Equal(level, last.ICONS);
            Close(form);
        }

        [Theory]
        [InlineData("tips.php", "<?php $n = strlen", "int strlen(string $string)")]
        [InlineData("tips.js", "var n = parseInt", "number parseInt(string,radix)")]
        [InlineData("tips.html", "strlen", "")]
        public void CallTipsForKnownFunctions(string name, string text, string tip)
        {
            Form1 form;
            Scintilla editor = Open(out form, name, text);
            // ShowCallTip looks at the word before the caret, so the caret is moved to the end
            // first. It returns the tip text: empty for an html file, even for a PHP function
            // name.
            editor.GotoPosition(editor.TextLength);
            Assert.Equal(tip, Ui.Call(form, "ShowCallTip", editor));
            Close(form);
        }

        [Fact]
        public void DrawOverTheEditorThenClear()
        {
            Form1 form;
            Scintilla editor = Open(out form, "draw.html", "<p>draw</p>");
            Panel panel = Ui.Get<Panel>(form, "PanelEditor");
            // The color dialog is preset to red, and the queued handler presses OK when
            // SpinColor_Click shows it.
            Ui.Get<ColorDialog>(form, "colorDialog1").Color = Color.Red;
            Ui.OnDialog(d => Ui.Press(d, "OK"));
            Ui.Call(form, "SpinColor_Click", null, EventArgs.Empty);
            Assert.Equal(Color.Red.ToArgb(), Ui.Get<ToolStripTextBox>(form, "ColorAlpha").BackColor.ToArgb());
            // Choosing a color enters drawing mode, which hides the editor and colors the
            // ColorAlpha box.
            Assert.False(editor.Visible);
            Ui.Call(form, "PanelEditor_MouseDown", panel, new MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0));
            // Drags with the left button from (10,10) to (40,30). The pixel checked at (25,20) is
            // the midpoint of that stroke.
            Ui.Call(form, "PanelEditor_MouseMove", panel, new MouseEventArgs(MouseButtons.Left, 0, 40, 30, 0));
            Bitmap shot = new Bitmap(panel.Width, panel.Height);
            panel.DrawToBitmap(shot, panel.ClientRectangle);
            Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(25, 20).ToArgb());

            Ui.Click(form, "LoseBtn");
            // After LoseBtn, Refresh and Pump let the panel repaint, so the editor shows again and
            // LoseBtn turns disabled.
            panel.Refresh();
            Ui.Pump();
            Assert.True(editor.Visible);
            Assert.False(Ui.Get<ToolStripItem>(form, "LoseBtn").Enabled);
            Close(form);
        }

        [Fact]
        public void TakeScreenshotSavesAJpeg()
        {
            // The screenshot is saved in the same temporary folder as the test files.
            string file = Path.Combine(Path.GetDirectoryName(Ui.TempFile("x.txt", "")), "shot.jpg");
            File.Delete(file);
            Form1 form;
            Open(out form, "shot.html", "<p>shot</p>");
            Ui.OnDialog(d => Ui.ChooseFile(d, file, "Save"));
            Ui.Click(form, "getScreen");
            // The file can appear after the click returns, so the loop pumps messages up to 50
            // times until it exists.
            for (int i = 0; i < 50 && !File.Exists(file); i++) Ui.Pump();
            // The image is disposed at the end of the using, so the file is not left open. Its
            // size equals PanelEditor's size.
            using (Image image = Image.FromFile(file))
                Assert.Equal(Ui.Get<Panel>(form, "PanelEditor").Size, image.Size);
            Close(form);
        }
    }
}
