/*
 * Checks the editing tools in isolation: Finder search and replace over a bare Scintilla control,
 * and HtmlFormatter output into a StringWriter. Also checks Minify and Uncomment, called by name
 * on a Form1 opened on an empty temporary .js file, and the snippet store's filter.
 */
using System;
using System.IO;
using System.Linq;
using ScintillaNET;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> The rules the editing tools rest on: search, formatting, minifying and the snippet filter. </summary>
    public class EditRuleTests
    {
        [Theory]
        [InlineData("a a a", "a", false, false, " Result 1 / 3| Result 2 / 3| Result 3 / 3| Result 1 / 3")]
        [InlineData("A a", "a", false, true, " Result 1 / 2| Result 2 / 2")]
        [InlineData("x1 y22 z", "[0-9]+", true, false, " Result 1 / 2| Result 2 / 2| Result 1 / 2")]
        [InlineData("abc", "(", true, false, "Not found.")]
        [InlineData("abc", "a.c", false, false, "Not found.")]
        public void FinderStepsThroughTheMatches(string text, string search, bool regex, bool ignoreCase, string steps)
        {
            Scintilla editor = new Scintilla { Text = text };
            Finder finder = new Finder { UseRegularexp = regex, IgnoreCase = ignoreCase };
            // Each Find moves to the next match and reports " Result n / total", wrapping to the
            // first after the last. An invalid pattern "(" gives "Not found.", and so does "a.c",
            // where the dot is literal without regex.
            foreach (string expected in steps.Split('|'))
                Assert.Equal(expected, finder.Find(search, editor));
        }

        [Theory]
        [InlineData("a.b A.B axb", "a.b", "-", false, true, "- - axb", 2)]
        [InlineData("a.b A.B", "a.b", "-", false, false, "- A.B", 1)]
        [InlineData("x1 y22", "([0-9]+)", "<$1>", true, false, "x<1> y<22>", 2)]
        [InlineData("Ab ab", "[a-z]b", "-", true, false, "Ab -", 1)]
        [InlineData("Ab ab", "[a-z]b", "-", true, true, "- -", 2)]
        [InlineData("a+b A+B", "a+b", "$0!", false, true, "$0! $0!", 2)]
        public void ReplaceAllCountsAndReplaces(string text, string find, string replace, bool regex, bool ignoreCase, string result, int count)
        {
            Scintilla editor = new Scintilla { Text = text };
            Finder finder = new Finder { UseRegularexp = regex, IgnoreCase = ignoreCase };
            // Without regex, "." and "+" match themselves and "$0" is written literally; with
            // regex, $1 inserts the captured digits and ignoreCase widens [a-z] to the capital.
            finder.Find(find, editor);
            Assert.Equal(count, finder.ReplaceAll(find, replace, editor));
            Assert.Equal(result, editor.Text);
            // The next Find starts over on the new text, as a fresh finder would.
            Assert.Equal(new Finder { UseRegularexp = regex, IgnoreCase = ignoreCase }.Find(find, editor), finder.Find(find, editor));

            // Replacing one match, with no Find before it, changes the first match only.
            Scintilla one = new Scintilla { Text = text };
            new Finder { UseRegularexp = regex, IgnoreCase = ignoreCase }.ReplaceONE(find, replace, one);
            // A one-match case must equal the full result, and a no-match case must leave the text
            // as it was; with several matches, neither holds.
            Assert.Equal(count == 1, one.Text == result);
            Assert.Equal(count == 0, one.Text == text);
        }

        [Theory]
        [InlineData("<ul><li>a</li></ul>", "<ul>|\t<li>|\t\ta|\t</li>|</ul>")]
        [InlineData("<p>a<br>b<img src=x /></p>", "<p>|\ta|\t<br>|\tb|\t<img src=x />|</p>")]
        [InlineData("<div><script>if (a<b) { x(); }</script><!-- c --></div>", "<div>|\t<script>if (a<b) { x(); }</script>|\t<!-- c -->|</div>")]
        [InlineData("<b>x</b></i><p>", "<b>|\tx|</b>|</i>|<p>")]
        public void FormatterIndentsOneTabPerOpenElement(string html, string lines)
        {
            StringWriter output = new StringWriter();
            new HtmlFormatter().Format(html, output);
            // Empty entries are dropped, so only line text and leading tabs are compared. br and a
            // self-closed img add no depth, and script and comment text stay whole. A stray
            // closing tag stays at the margin, and an unclosed p ends the output.
            Assert.Equal(lines.Split('|'), output.ToString().Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries));
        }

        [Theory]
        [InlineData("Minify", "<p>\n\t<b>x</b>  y\n</p>", "<p><b>x</b> y </p>")]
        [InlineData("Minify", "var a = 1; /* note */\n// line\nvar b = 2;", "var a = 1; var b = 2;")]
        [InlineData("Minify", "<p>a</p><!-- hidden --><p>b</p>", "<p>a</p><p>b</p>")]
        [InlineData("Uncomment", "x(); // tail\n  // whole line\ny();", "x();\n \ny();")]
        [InlineData("Uncomment", "s = \"// kept\";", "s = \"// kept\";")]
        public void MinifyAndRemoveComments(string method, string text, string result)
        {
            Form1 form = Ui.Start(Ui.TempFile("rules.js", ""));
            Assert.Equal(result.Replace("\n", Environment.NewLine), ((string)Ui.Call(form, method, text)).Replace("\n", Environment.NewLine));
            form.Close();
        }

        [Theory]
        [InlineData(" ", "nav|card|footer")]
        [InlineData("CARD", "card")]
        [InlineData("margin", "footer")]
        [InlineData("table", "")]
        public void SnippetFilterMatchesNameOrCode(string filter, string names)
        {
            Extended.Snipsets store = new Extended.Snipsets();
            store.Items.Add(new Extended.Snipsets.Snipset { Name = "nav", Code = "<nav></nav>" });
            store.Items.Add(new Extended.Snipsets.Snipset { Name = "Card", Code = "<div class=card>" });
            store.Items.Add(new Extended.Snipsets.Snipset { Name = "footer", Code = "footer { margin: 0 }" });
            // The filter ignores case and matches name or code: "CARD" finds Card, "margin" only
            // the footer's code, "table" nothing, and a blank filter returns all three in order.
            Assert.Equal(names, string.Join("|", store.Filter(filter).Select(s => s.Name.ToLower())));
        }
    }
}
