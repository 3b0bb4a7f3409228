namespace LordaTia
{
    using System;
    using System.Linq;

    internal partial class TableRange
    {
        /// <summary>
        /// Puts the tab-separated rows in at the cursor as a table with single borders, one column
        /// for each field of the widest row.
        /// </summary>
        public void convertToTable(string rows)
        {
            int columns = rows.Split(new[] { "\r\n", "\n", "\r" }, StringSplitOptions.None).Max(r => r.Split('\t').Length);
            this.myRange.Text = rows;
            this.myTable = this.myRange.ConvertToTable("\t", Type.Missing, columns);
            this.applyBorders();
        }

        /// <summary>
        /// The sticker table. After the key, the second line is the title, and the lines after it
        /// come in threes: a column's width, its heading ('|' for a line break) and its value. The
        /// table has the title across the top, the headings, then the values.
        /// </summary>
        public void typeThirteen(string[] contents)
        {
            this.tableData = contents.Skip(2).ToList();
            this.getColumnsWidthsAndText();
            this.headingParagraphs();
            int columns = this.columnWidths.Count;
            string[] values = this.tableData.Where((d, i) => i % 3 == 2).ToArray();
            string empty = new string('\t', columns - 1);
            this.convertToTable(contents[1] + empty + "\r\n" + empty + "\r\n" + string.Join("\t", values));
            this.setColumnWidthsAndText(columns);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, columns));
            this.styleHeadings(true, new int[] { 1, 1, 2, columns });
            this.exitTable();
        }
    }
}
