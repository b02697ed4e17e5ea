// Stand-in for ScintillaNET's Line and LineCollection: the lines of the text held by the Scintilla
// stand-in (see Scintilla.cs), computed from its text. A line's text includes its end-of-line
// characters; indexes out of range are clamped to the first or last line.
using System.Collections;
using System.Collections.Generic;

namespace ScintillaNET
{
    public class LineCollection : IEnumerable<Line>
    {
        private readonly Scintilla scintilla;

        internal LineCollection(Scintilla scintilla)
        {
            this.scintilla = scintilla;
        }

        public int Count
        {
            get { return scintilla.LineStarts.Count; }
        }

        public Line this[int index]
        {
            get { return new Line(scintilla, Scintilla.Clamp(index, 0, Count - 1)); }
        }

        // Count is read on every step, so lines may be edited while they are enumerated.
        public IEnumerator<Line> GetEnumerator()
        {
            for (int i = 0; i < Count; i++)
                yield return this[i];
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class Line
    {
        private readonly Scintilla scintilla;

        internal Line(Scintilla scintilla, int index)
        {
            this.scintilla = scintilla;
            Index = index;
        }

        public int Index { get; private set; }

        public int Position
        {
            get { return scintilla.LineStarts[Index]; }
        }

        public int EndPosition
        {
            get
            {
                List<int> starts = scintilla.LineStarts;
                return Index + 1 < starts.Count ? starts[Index + 1] : scintilla.TextLength;
            }
        }

        public int Length
        {
            get { return EndPosition - Position; }
        }

        public string Text
        {
            get { return scintilla.GetTextRange(Position, Length); }
        }

        public string AnnotationText
        {
            get { return scintilla.GetAnnotation(Index); }
            set { scintilla.SetAnnotation(Index, value); }
        }

        /// <summary>Width in columns of the leading spaces and tabs. Setting it rewrites them, with
        /// tabs first when the editor uses tabs.</summary>
        public int Indentation
        {
            get
            {
                string text = Text;
                int tab = System.Math.Max(1, scintilla.TabWidth), columns = 0;
                foreach (char c in text)
                {
                    if (c == ' ') columns++;
                    else if (c == '\t') columns = (columns / tab + 1) * tab;
                    else break;
                }
                return columns;
            }
            set
            {
                string text = Text;
                int blanks = 0;
                while (blanks < text.Length && (text[blanks] == ' ' || text[blanks] == '\t')) blanks++;
                int columns = System.Math.Max(0, value), tab = System.Math.Max(1, scintilla.TabWidth);
                string indent = scintilla.UseTabs
                    ? new string('\t', columns / tab) + new string(' ', columns % tab)
                    : new string(' ', columns);
                if (text.Substring(0, blanks) == indent) return;
                scintilla.ReplaceRange(Position, Position + blanks, indent);
            }
        }
    }
}
