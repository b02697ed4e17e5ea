/*
 * Checks that each HtmlAction maps to one of the listed browser command names, ignoring case, and
 * that a font-size step stays within 1 to 7.
 */
using System;
using System.Windows.Forms;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> The composer's rules that need no browser engine. </summary>
    public class ComposerRuleTests
    {
        [Fact]
        public void EveryActionRunsABrowserCommand()
        {
            string[] commands = { "Bold", "Italic", "Underline", "JustifyLeft", "JustifyCenter", "JustifyRight", "JustifyFull",
                "FontName", "FontSize", "ForeColor", "BackColor", "CreateLink", "Unlink", "Undo", "Redo" };
            foreach (HtmlAction action in Enum.GetValues(typeof(HtmlAction)))
                Assert.Contains(HtmlEditor.CommandId(action), commands, StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Sizes clamp at 7 going up and at 1 going down; a null size expects 4 up and 2 down, as
        /// if stepping from 3.
        /// </summary>
        [Theory]
        [InlineData(3, true, 4)]
        [InlineData(7, true, 7)]
        [InlineData(2, false, 1)]
        [InlineData(1, false, 1)]
        [InlineData(null, true, 4)]
        [InlineData(null, false, 2)]
        public void FontSizeStepsStayBetweenOneAndSeven(object current, bool up, int expected)
        {
            Assert.Equal(expected, HtmlEditor.StepFontSize(current, up));
        }
    }
}
