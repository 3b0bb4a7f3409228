// Stand-in for Word's tables (Microsoft.Office.Interop.Word). A table keeps its shape as a grid
// of slots, each slot pointing at the cell that covers it; its text stays in the story, each
// row's cells in order, each followed by its end-of-cell mark, then the end-of-row mark. As in
// Word, a row's cells are counted left to right, a cell merged across columns counting once and
// a cell merged down from the row above counting in each row it covers.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Word
{
    public class Table
    {
        /// <summary>The width of the text on the page, which a window-fitted table fills.</summary>
        internal const float PageWidth = 481.9f;

        internal readonly Story Story;
        internal readonly List<Cell[]> Grid = new List<Cell[]>();
        internal readonly List<float> ColumnWidths;
        internal readonly Ch StartMark;
        internal readonly Dictionary<WdBorderType, Border> borders = new Dictionary<WdBorderType, Border>();

        internal Table(Story story, int columns, int rows, CharFormat format)
        {
            Story = story;
            StartMark = new Ch { Mark = Mark.TableStart, Table = this, F = format };
            ColumnWidths = Enumerable.Repeat(PageWidth / columns, columns).ToList();
            for (int r = 0; r < rows; r++)
                Grid.Add(Enumerable.Range(0, columns).Select(c => new Cell(this)).ToArray());
        }

        /// <summary>
        /// The table's characters as first laid out from each row's fields: a cell for each field,
        /// the last cell taking any fields beyond the table's columns.
        /// </summary>
        internal List<Ch> Layout(List<List<List<Ch>>> rows)
        {
            var chars = new List<Ch> { StartMark };
            for (int r = 0; r < Grid.Count; r++)
            {
                List<List<Ch>> fields = rows[r];
                int columns = Grid[r].Length;
                for (int c = 0; c < columns; c++)
                {
                    IEnumerable<List<Ch>> text = c < columns - 1 ? fields.Skip(c).Take(1) : fields.Skip(c);
                    bool firstField = true;
                    foreach (List<Ch> field in text)
                    {
                        if (!firstField)
                            chars.Add(new Ch { C = '\t', F = StartMark.F.Clone() });
                        chars.AddRange(field);
                        firstField = false;
                    }
                    chars.Add(EndMark(Grid[r][c], false));
                }
                chars.Add(RowEndMark());
            }
            return chars;
        }

        internal Ch EndMark(Cell cell, bool continuation)
        {
            return new Ch { Mark = Mark.CellEnd, Table = this, Cell = cell, Cont = continuation, F = StartMark.F.Clone() };
        }

        internal Ch RowEndMark()
        {
            return new Ch { Mark = Mark.RowEnd, Table = this, F = StartMark.F.Clone() };
        }

        internal int Length { get { return Range.End - Range.Start; } }

        internal int StartPosition { get { return Story.IndexOf(StartMark); } }

        /// <summary>The end marks of each row's cells, in order, and the row's end mark last.</summary>
        internal List<List<int>> Marks()
        {
            var rows = new List<List<int>> { new List<int>() };
            for (int i = StartPosition + 1; rows.Count <= Grid.Count && i < Story.Length; i++)
            {
                Ch ch = Story.Chars[i];
                if (ch.Table != this)
                    continue;
                rows[rows.Count - 1].Add(i);
                if (ch.Mark == Mark.RowEnd)
                    rows.Add(new List<int>());
            }
            rows.RemoveAt(rows.Count - 1);
            return rows;
        }

        /// <summary>Where the text of the cell that a mark ends begins.</summary>
        internal int SegmentStart(int mark)
        {
            int i = mark - 1;
            while (i > StartPosition && Story.Chars[i].Table != this)
                i--;
            return i + 1;
        }

        public Range Range
        {
            get
            {
                List<List<int>> marks = Marks();
                int start = StartPosition;
                return new Range(Story, start, marks.Count == 0 ? start + 1 : marks.Last().Last() + 1);
            }
        }

        /// <summary>
        /// A Row outside the table throws ArgumentOutOfRangeException from the list here, not the
        /// COMException that Word raises and that a bad Column gets.
        /// </summary>
        public Cell Cell(int Row, int Column)
        {
            List<int> row = Marks()[Row - 1];
            if (Column < 1 || Column >= row.Count)
                throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
            return Story.Chars[row[Column - 1]].Cell;
        }

        public Rows Rows { get { return new Rows(this); } }
        public Columns Columns { get { return new Columns(this); } }
        public Borders Borders { get { return new Borders(borders); } }

        public void Select()
        {
            Range.Select();
        }

        /// <summary>Fitted to the window, the columns keep their proportions and fill the page width.</summary>
        public void AutoFitBehavior(WdAutoFitBehavior Behavior)
        {
            // wdAutoFitContent leaves the widths unchanged here, while Word resizes the columns to
            // fit their contents.
            if (Behavior != WdAutoFitBehavior.wdAutoFitWindow)
                return;
            float total = ColumnWidths.Sum();
            for (int c = 0; c < ColumnWidths.Count; c++)
                ColumnWidths[c] = ColumnWidths[c] * PageWidth / total;
        }

        internal IEnumerable<Cell> CellsOfColumn(int column)
        {
            return Grid.Select(r => r[column]).Distinct();
        }

        internal void InsertRow(int before)
        {
            Cell[] row = Enumerable.Range(0, ColumnWidths.Count).Select(c => new Cell(this)).ToArray();
            int at = before < Grid.Count ? SegmentStart(Marks()[before][0]) : Range.End;
            var chars = row.Select(c => EndMark(c, false)).ToList();
            chars.Add(RowEndMark());
            Story.Chars.InsertRange(at, chars);
            Grid.Insert(before, row);
        }

        internal void DeleteColumn(int column)
        {
            List<List<int>> marks = Marks();
            var remove = new List<int>();
            for (int r = 0; r < Grid.Count; r++)
            {
                Cell cell = Grid[r][column];
                if (Grid[r].Count(c => c == cell) > 1)
                    continue;
                int mark = marks[r].First(m => Story.Chars[m].Cell == cell);
                remove.AddRange(Enumerable.Range(SegmentStart(mark), mark - SegmentStart(mark) + 1));
            }
            foreach (int i in remove.OrderByDescending(i => i))
                Story.Chars.RemoveAt(i);
            for (int r = 0; r < Grid.Count; r++)
                Grid[r] = Grid[r].Where((c, i) => i != column).ToArray();
            ColumnWidths.RemoveAt(column);
        }

        /// <summary>Merges the cells of the smallest rectangle of slots that holds both cells whole.</summary>
        internal void Merge(Cell into, Cell other)
        {
            int top = Math.Min(into.Top, other.Top), bottom = Math.Max(into.Bottom, other.Bottom);
            int left = Math.Min(into.Left, other.Left), right = Math.Max(into.Right, other.Right);
            bool grown = true;
            while (grown)
            {
                grown = false;
                for (int r = top; r <= bottom; r++)
                    for (int c = left; c <= right; c++)
                    {
                        Cell x = Grid[r][c];
                        if (x.Top < top || x.Bottom > bottom || x.Left < left || x.Right > right)
                        {
                            top = Math.Min(top, x.Top); bottom = Math.Max(bottom, x.Bottom);
                            left = Math.Min(left, x.Left); right = Math.Max(right, x.Right);
                            grown = true;
                        }
                    }
            }
            var absorbed = new List<Cell>();
            for (int r = top; r <= bottom; r++)
                for (int c = left; c <= right; c++)
                    if (!absorbed.Contains(Grid[r][c]))
                        absorbed.Add(Grid[r][c]);
            // The merged cell holds each cell's text, one paragraph each, in reading order.
            List<Ch> text = new List<Ch>();
            foreach (Cell x in absorbed.Where(x => x.Range.Text != "\r\a"))
            {
                if (text.Count > 0)
                    text.Add(new Ch { C = '\r', F = StartMark.F.Clone() });
                Range r = x.Range;
                text.AddRange(Story.Chars.Skip(r.Start).Take(r.End - r.Start - 1));
            }
            List<List<int>> marks = Marks();
            for (int r = bottom; r >= top; r--)
            {
                List<int> inRow = marks[r].Take(marks[r].Count - 1).Where(m => absorbed.Contains(Story.Chars[m].Cell)).ToList();
                int from = SegmentStart(inRow.First()), to = inRow.Last();
                Story.Chars.RemoveRange(from, to - from + 1);
                var segment = new List<Ch>();
                if (r == top)
                    segment.AddRange(text);
                segment.Add(EndMark(into, r != top));
                Story.Chars.InsertRange(from, segment);
            }
            for (int r = top; r <= bottom; r++)
                for (int c = left; c <= right; c++)
                    Grid[r][c] = into;
        }
    }

    public class Cell
    {
        private readonly Table table;

        internal Cell(Table table)
        {
            this.table = table;
            Shading = new Shading();
        }

        private IEnumerable<int[]> Slots()
        {
            for (int r = 0; r < table.Grid.Count; r++)
                for (int c = 0; c < table.Grid[r].Length; c++)
                    if (table.Grid[r][c] == this)
                        yield return new[] { r, c };
        }

        internal int Top { get { return Slots().Min(s => s[0]); } }
        internal int Bottom { get { return Slots().Max(s => s[0]); } }
        internal int Left { get { return Slots().Min(s => s[1]); } }
        internal int Right { get { return Slots().Max(s => s[1]); } }
        internal int RowSpan { get { return Bottom - Top + 1; } }
        internal int ColumnSpan { get { return Right - Left + 1; } }

        /// <summary>The cell's text and its end-of-cell mark.</summary>
        public Range Range
        {
            get
            {
                int mark = table.Story.Chars.FindIndex(ch => ch.Mark == Mark.CellEnd && ch.Cell == this && !ch.Cont);
                return new Range(table.Story, table.SegmentStart(mark), mark + 1);
            }
        }

        public float Width
        {
            get { return Enumerable.Range(Left, ColumnSpan).Sum(c => table.ColumnWidths[c]); }
        }

        public WdCellVerticalAlignment VerticalAlignment { get; set; }
        public Shading Shading { get; private set; }

        public void Merge(Cell MergeTo)
        {
            table.Merge(this, MergeTo);
        }
    }

    public class Cells : IEnumerable<Cell>
    {
        private readonly List<Cell> cells;

        internal Cells(List<Cell> cells)
        {
            this.cells = cells;
        }

        public int Count { get { return cells.Count; } }

        public WdCellVerticalAlignment VerticalAlignment
        {
            get { return cells.Count > 0 ? cells[0].VerticalAlignment : WdCellVerticalAlignment.wdCellAlignVerticalTop; }
            set { cells.ForEach(c => c.VerticalAlignment = value); }
        }

        public Shading Shading
        {
            get { return new Shading(cells.Select(c => c.Shading)); }
        }

        public IEnumerator<Cell> GetEnumerator() { return cells.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Shading
    {
        private readonly List<Shading> targets;
        private WdColor color = WdColor.wdColorAutomatic;

        internal Shading(IEnumerable<Shading> targets = null)
        {
            this.targets = targets == null ? null : targets.ToList();
        }

        public WdColor BackgroundPatternColor
        {
            get { return targets == null ? color : targets.Select(t => t.color).FirstOrDefault(); }
            set
            {
                if (targets == null)
                    color = value;
                else
                    targets.ForEach(t => t.color = value);
            }
        }
    }

    public class Row
    {
        private readonly Table table;
        private readonly int index;

        internal Row(Table table, int index)
        {
            this.table = table;
            this.index = index;
        }

        internal int Index { get { return index; } }

        public Range Range
        {
            get
            {
                List<int> marks = table.Marks()[index];
                return new Range(table.Story, table.SegmentStart(marks[0]), marks.Last() + 1);
            }
        }

        public Cells Cells
        {
            get
            {
                List<int> marks = table.Marks()[index];
                return new Cells(marks.Take(marks.Count - 1).Select(m => table.Story.Chars[m].Cell).ToList());
            }
        }
    }

    public class Rows
    {
        private readonly Table table;

        internal Rows(Table table)
        {
            this.table = table;
        }

        public int Count { get { return table.Grid.Count; } }

        /// <summary>
        /// An index outside 1 to Count gives a Row that only fails when used, where Word raises an
        /// error at once.
        /// </summary>
        public Row this[int index] { get { return new Row(table, index - 1); } }

        /// <summary>Adds an empty row before the given row, or at the end.</summary>
        public Row Add(ref object BeforeRow)
        {
            int before = BeforeRow is Row ? ((Row)BeforeRow).Index : table.Grid.Count;
            table.InsertRow(before);
            return new Row(table, before);
        }
    }

    public class Column
    {
        private readonly Table table;
        private readonly int index;

        internal Column(Table table, int index)
        {
            this.table = table;
            this.index = index;
        }

        public float Width
        {
            get { return table.ColumnWidths[index]; }
            set { table.ColumnWidths[index] = value; }
        }

        /// <summary>
        /// RulerStyle is ignored, so only this column's width changes; Word, for styles other than
        /// wdAdjustNone, also adjusts other columns.
        /// </summary>
        public void SetWidth(float ColumnWidth, WdRulerStyle RulerStyle)
        {
            Width = ColumnWidth;
        }

        public void Delete()
        {
            table.DeleteColumn(index);
        }

        /// <summary>Selects the column's cells; a paragraph format set on the selection then goes to their text.</summary>
        public void Select()
        {
            Range range = table.Range;
            range.Select();
            range.Document.Application.Selection.SetSpan(range.Start, range.End, table.CellsOfColumn(index).ToList());
        }
    }

    public class Columns
    {
        private readonly Table table;

        internal Columns(Table table)
        {
            this.table = table;
        }

        public int Count { get { return table.ColumnWidths.Count; } }

        /// <summary>
        /// No check is made here. Word raises an error for an index outside 1 to Count, and for a
        /// table with cells merged across columns, whose columns can't be accessed one by one.
        /// </summary>
        public Column this[int index] { get { return new Column(table, index - 1); } }
    }

    public class Tables : IEnumerable<Table>
    {
        private readonly List<Table> tables;

        internal Tables(IEnumerable<Table> tables)
        {
            this.tables = tables.ToList();
        }

        public int Count { get { return tables.Count; } }

        public Table this[int index]
        {
            get
            {
                if (index < 1 || index > tables.Count)
                    throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
                return tables[index - 1];
            }
        }

        /// <summary>Puts an empty table of the given size in place of the range.</summary>
        public Table Add(Range Range, int NumRows, int NumColumns, object DefaultTableBehavior = null, object AutoFitBehavior = null)
        {
            Range.Text = string.Concat(Enumerable.Repeat(new string('\t', NumColumns - 1) + "\r", NumRows));
            return Range.ConvertToTable("\t", NumRows, NumColumns);
        }

        public IEnumerator<Table> GetEnumerator() { return tables.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Borders
    {
        private readonly Dictionary<WdBorderType, Border> borders;

        internal Borders(Dictionary<WdBorderType, Border> borders)
        {
            this.borders = borders;
        }

        public Border this[WdBorderType type]
        {
            get
            {
                Border border;
                if (!borders.TryGetValue(type, out border))
                    borders[type] = border = new Border();
                return border;
            }
        }
    }

    public class Border
    {
        public WdLineStyle LineStyle { get; set; }
    }
}
