// Stand-in for Word's ranges and selection (Microsoft.Office.Interop.Word): a span of a story
// that reads and replaces its text, formats it, finds and replaces in it, and turns it into a
// table.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Word
{
    public class Range
    {
        internal Story Story;
        private int startAt, endAt;
        private Find find;

        // A range keeps within its story when text is taken out of the story.
        private int start { get { return Math.Min(startAt, Story.Length); } set { startAt = value; } }
        private int end { get { return Math.Max(start, Math.Min(endAt, Story.Length)); } set { endAt = value; } }

        internal Range(Story story, int start, int end)
        {
            Story = story;
            this.start = Math.Max(0, Math.Min(start, story.Length));
            this.end = Math.Max(this.start, Math.Min(end, story.Length));
        }

        public virtual int Start
        {
            get { return start; }
            set { start = Math.Max(0, Math.Min(value, Story.Length)); if (end < start) end = start; }
        }

        public virtual int End
        {
            get { return end; }
            set { end = Math.Max(0, Math.Min(value, Story.Length)); if (start > end) start = end; }
        }

        public Document Document { get { return Story.Document; } }

        /// <summary>
        /// The text, with each end-of-cell or end-of-row mark as "\r\a". Setting it replaces the
        /// text (never a cell's own end mark) and the range then covers the new text.
        /// </summary>
        public string Text
        {
            get { return Story.Render(start, end); }
            set
            {
                int e = end;
                if (e > start && Story.Chars[e - 1].Mark == Mark.CellEnd)
                    e--;
                CharFormat format = InsertFormat(start);
                Story.Chars.RemoveRange(start, e - start);
                end = start + Story.Insert(start, value, format);
            }
        }

        /// <summary>The format that text inserted at this position takes.</summary>
        internal virtual CharFormat InsertFormat(int position)
        {
            Selection selection = Document.Application.Selection;
            if (selection != null && selection.Story == Story && selection.Start == position && selection.End == position)
                return selection.Typing;
            return Story.FormatAt(position);
        }

        public void InsertAfter(string Text)
        {
            end += Story.Insert(end, Text, InsertFormat(end));
        }

        public object Style
        {
            get { return FirstFormat.Style; }
            set { Apply(f => f.Style = Convert.ToString(value)); }
        }

        public Font Font { get { return new Font(this); } }

        public ParagraphFormat ParagraphFormat { get { return new ParagraphFormat(this); } }

        public Find Find { get { return find ?? (find = new Find(this)); } }

        public InlineShapes InlineShapes { get { return new InlineShapes(this); } }

        public Fields Fields { get { return new Fields(Story); } }

        /// <summary>The tables that this range lies in or covers.</summary>
        public Tables Tables
        {
            get { return new Tables(Story.Tables.Where(t => t.Range.Start <= end && t.Range.End >= start && (t.Range.End > start || start == end))); }
        }

        /// <summary>The cells whose end marks lie in the range.</summary>
        public Cells Cells
        {
            get { return new Cells(CellsCovered().ToList()); }
        }

        internal virtual IEnumerable<Cell> CellsCovered()
        {
            for (int i = start; i < end; i++)
                if (Story.Chars[i].Mark == Mark.CellEnd && !Story.Chars[i].Cont)
                    yield return Story.Chars[i].Cell;
        }

        /// <summary>Sets a format on every character of the range; with nothing in it, on the typing format.</summary>
        internal virtual void Apply(Action<CharFormat> set)
        {
            bool any = false;
            for (int i = start; i < end; i++)
            {
                set(Story.Chars[i].F);
                any = true;
            }
            if (!any)
                SetTyping(set);
        }

        internal virtual void SetTyping(Action<CharFormat> set)
        {
        }

        internal virtual CharFormat FirstFormat
        {
            get { return start < end ? Story.Chars[start].F : Story.FormatAt(start); }
        }

        public void Collapse(object Direction = null)
        {
            if (Direction is WdCollapseDirection && (WdCollapseDirection)Direction == WdCollapseDirection.wdCollapseEnd)
                Start = end;
            else
                End = start;
        }

        public void Collapse(ref object Direction)
        {
            Collapse(Direction);
        }

        public void Select()
        {
            Selection selection = Document.Application.Selection;
            selection.MoveTo(Story);
            selection.SetSpan(start, end, CellsCovered().ToList());
        }

        /// <summary>
        /// Turns the range's text into a table: each paragraph a row, each separator a new cell,
        /// NumColumns cells a row. The range then covers the table.
        /// </summary>
        public Table ConvertToTable(object Separator = null, object NumRows = null, object NumColumns = null,
            object InitialColumnWidth = null, object Format = null, object ApplyBorders = null, object ApplyShading = null,
            object ApplyFont = null, object ApplyColor = null, object ApplyHeadingRows = null, object ApplyLastRow = null,
            object ApplyFirstColumn = null, object ApplyLastColumn = null, object AutoFit = null, object AutoFitBehavior = null,
            object DefaultTableBehavior = null)
        {
            // Only a string separator is read; a WdTableFieldSeparator value such as
            // wdSeparateByCommas falls back to a tab here, where Word splits on the character it
            // names.
            char separator = Separator is string && ((string)Separator).Length > 0 ? ((string)Separator)[0] : '\t';
            List<List<Ch>> paragraphs = Split(Story.Chars.Skip(start).Take(end - start), '\r');
            if (paragraphs.Count > 1 && paragraphs[paragraphs.Count - 1].Count == 0)
                paragraphs.RemoveAt(paragraphs.Count - 1);
            List<List<List<Ch>>> rows = paragraphs.Select(p => Split(p, separator)).ToList();
            int columns = NumColumns == null || NumColumns == Type.Missing ? rows.Max(r => r.Count) : Convert.ToInt32(NumColumns);
            CharFormat format = FirstFormat.Clone();
            Story.Chars.RemoveRange(start, end - start);
            Table table = new Table(Story, columns, rows.Count, format);
            Story.Chars.InsertRange(start, table.Layout(rows));
            end = start + table.Length;
            return table;
        }

        private static List<List<Ch>> Split(IEnumerable<Ch> text, char separator)
        {
            var pieces = new List<List<Ch>> { new List<Ch>() };
            foreach (Ch ch in text)
            {
                if (ch.Mark == Mark.None && ch.C == separator)
                    pieces.Add(new List<Ch>());
                else
                    pieces[pieces.Count - 1].Add(ch);
            }
            return pieces;
        }
    }

    /// <summary>The insertion point or the selected text, with the format that typing takes.</summary>
    public class Selection : Range
    {
        internal CharFormat Typing;
        private List<Cell> selectedCells = new List<Cell>();

        internal Selection(Story story) : base(story, 0, 0)
        {
            Typing = story.FormatAt(0).Clone();
        }

        public override int Start
        {
            get { return base.Start; }
            set { base.Start = value; Moved(); }
        }

        public override int End
        {
            get { return base.End; }
            set { base.End = value; Moved(); }
        }

        private void Moved()
        {
            selectedCells = new List<Cell>();
            Typing = Story.FormatAt(Start).Clone();
        }

        internal void MoveTo(Story story)
        {
            if (Story != story)
            {
                Story = story;
                SetSpan(0, 0, new List<Cell>());
            }
        }

        internal void SetSpan(int start, int end, List<Cell> cells)
        {
            base.Start = start;
            base.End = end;
            Typing = Story.FormatAt(start).Clone();
            selectedCells = cells;
        }

        public Range Range { get { return new Range(Story, Start, End); } }

        /// <summary>
        /// Always gives the document's header, wherever the selection is; Word raises an error when
        /// the selection is not in a header or footer.
        /// </summary>
        public HeaderFooter HeaderFooter { get { return new HeaderFooter(Document.Header); } }

        internal override CharFormat InsertFormat(int position)
        {
            return Typing;
        }

        internal override void SetTyping(Action<CharFormat> set)
        {
            set(Typing);
        }

        internal override IEnumerable<Cell> CellsCovered()
        {
            return selectedCells.Count > 0 ? selectedCells : base.CellsCovered();
        }

        /// <summary>A format set on selected cells (a selected column) goes to their text.</summary>
        internal override void Apply(Action<CharFormat> set)
        {
            if (selectedCells.Count > 0)
                selectedCells.ForEach(c => c.Range.Apply(set));
            else
                base.Apply(set);
        }

        /// <summary>Types text over the selection and leaves the insertion point after it.</summary>
        public void TypeText(string Text)
        {
            int at = Start;
            Story.Chars.RemoveRange(at, End - at);
            int length = Story.Insert(at, Text, Typing);
            base.Start = base.End = at + length;
            selectedCells = new List<Cell>();
        }

        public void TypeParagraph()
        {
            TypeText("\r");
        }

        /// <summary>Deletes the selection, or the character before the insertion point.</summary>
        public void TypeBackspace()
        {
            if (End > Start)
                TypeText("");
            else if (Start > 0 && Story.Chars[Start - 1].Mark == Mark.None)
            {
                Story.Chars.RemoveAt(Start - 1);
                base.Start = base.End = Start - 1;
            }
        }

        /// <summary>Pastes the clipboard's text over the selection.</summary>
        public void Paste()
        {
            TypeText(System.Windows.Forms.Clipboard.ContainsText() ? System.Windows.Forms.Clipboard.GetText() : "");
        }

        /// <summary>
        /// Only the typing format is reset and the selected text keeps its formatting, whereas Word
        /// removes character and paragraph formatting from the selection.
        /// </summary>
        public void ClearFormatting()
        {
            Typing = new CharFormat();
        }

        public void WholeStory()
        {
            SetSpan(0, Story.Length, new List<Cell>());
        }
    }

    /// <summary>A character format read from the first character and set on all of them.</summary>
    public class Font
    {
        private readonly Func<CharFormat> first;
        private readonly Action<Action<CharFormat>> apply;

        internal Font(Range range) : this(() => range.FirstFormat, range.Apply)
        {
        }

        internal Font(Func<CharFormat> first, Action<Action<CharFormat>> apply)
        {
            this.first = first;
            this.apply = apply;
        }

        /// <summary>
        /// A getter gives the first character's value even when the range mixes formats; Word
        /// returns wdUndefined (9999999) there.
        /// </summary>
        public int Bold { get { return first().Bold; } set { apply(f => f.Bold = value); } }
        public int Italic { get { return first().Italic; } set { apply(f => f.Italic = value); } }
        public int Hidden { get { return first().Hidden; } set { apply(f => f.Hidden = value); } }
        public float Size { get { return first().Size; } set { apply(f => f.Size = value); } }
        public string Name { get { return first().Name; } set { apply(f => f.Name = value); } }

        public int Superscript
        {
            get { return first().Superscript; }
            set { apply(f => { f.Superscript = value; if (value != 0) f.Subscript = 0; }); }
        }

        public int Subscript
        {
            get { return first().Subscript; }
            set { apply(f => { f.Subscript = value; if (value != 0) f.Superscript = 0; }); }
        }
    }

    /// <summary>A paragraph format, set on every paragraph that the range touches.</summary>
    public class ParagraphFormat
    {
        private readonly Range range;

        internal ParagraphFormat(Range range)
        {
            this.range = range;
        }

        /// <summary>
        /// The getter gives the first character's alignment where Word returns wdUndefined for
        /// mixed paragraphs. The setter changes only the range's own characters, or the typing
        /// format when the range is empty, while Word sets whole paragraphs.
        /// </summary>
        public WdParagraphAlignment Alignment
        {
            get { return range.FirstFormat.Alignment; }
            set { range.Apply(f => f.Alignment = value); }
        }
    }

    /// <summary>The pictures in a range.</summary>
    public class InlineShapes
    {
        private readonly Range range;

        internal InlineShapes(Range range)
        {
            this.range = range;
        }

        private List<Ch> Pictures
        {
            get { return range.Story.Chars.Skip(range.Start).Take(range.End - range.Start).Where(c => c.Mark == Mark.Picture).ToList(); }
        }

        public int Count { get { return Pictures.Count; } }

        /// <summary>
        /// An index outside 1 to Count throws ArgumentOutOfRangeException here rather than the COM
        /// error Word raises.
        /// </summary>
        public InlineShape this[int index] { get { return new InlineShape(range.Story, Pictures[index - 1]); } }

        /// <summary>Puts the picture file in at the start of the range, as Word does; a missing file throws.</summary>
        public InlineShape AddPicture(string FileName, object LinkToFile = null, object SaveWithDocument = null, object Range = null)
        {
            if (!System.IO.File.Exists(FileName))
                throw new System.Runtime.InteropServices.COMException("The file " + FileName + " could not be found.");
            Ch picture = new Ch { C = '/', F = range.InsertFormat(range.Start).Clone(), Mark = Mark.Picture, Picture = FileName };
            range.Story.Chars.Insert(range.Start, picture);
            return new InlineShape(range.Story, picture);
        }
    }

    public class InlineShape
    {
        private readonly Story story;
        private readonly Ch picture;

        internal InlineShape(Story story, Ch picture)
        {
            this.story = story;
            this.picture = picture;
        }

        public string FileName { get { return picture.Picture; } }

        public void Delete()
        {
            story.Chars.Remove(picture);
        }
    }
}
