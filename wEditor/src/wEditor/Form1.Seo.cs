/*
 * Holds two nested range records for Form1. SeoBlock pairs a start–end range with HTML, suggestion
 * and display strings and a list of TextBlock ranges; TextBlock is a start–end range with an
 * indent.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.CSharp.RuntimeBinder;
using wEditor.Utils;

namespace wEditor
{
    public partial class Form1 : Form
    {
        private class SeoBlock
        {
            public int _start { get; set; }

            public int _end { get; set; }

            public string _html { get; set; }

            public string _display { get; set; }

            public string _suggest { get; set; }

            public List<TextBlock> TextBlock { get; set; }
            /// <summary>
            /// Every argument has a default, so new SeoBlock() gives a zero range, empty strings
            /// and an empty, non-null TextBlock list.
            /// </summary>
            public SeoBlock(int start=0, int end=0, string html="", string suggest="", string display="")
            {
                _start = start;
                _end = end;
                this._html = html;
                _suggest = suggest;
                _display = display;
                this.TextBlock = new List<TextBlock>();
            }

            
            /// <summary>
            /// Returns only the suggestion text, so a list control holding SeoBlock objects shows
            /// _suggest rather than the HTML.
            /// </summary>
            public override string ToString()
            {
                return _suggest;
            }
        }

        private class TextBlock
        {
            public int _start { get; set; }

            public int _end { get; set; }

            public int _indent { get; set; }
            public TextBlock(int start, int end)
            {
                _start = start;
                _end = end;
            }
        }
    }
}
