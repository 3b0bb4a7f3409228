/*
 * Turns a block of tagged text lines into Word tables, then tidies narrow tables by merging
 * overlong cells. An instance walks the lines from a starting index. For each QH line, setValues
 * parses a pipe-separated header and getTableType picks a typeN method. That method joins the
 * following cell lines into tab- and newline-separated text and passes it to a TableRange for
 * conversion, a header row and headings. getTableRows moves the shared lineNumber cursor past each
 * block, so main resumes after it. The static cleanUp overloads work on Word tables directly and
 * share the max list and numberColumns with merge.
 */
using System;
using System.Collections.Generic;

namespace LordaTia
{
    class Table
    {

        /// <summary>
        /// Cursor into contents shared by main and getTableRows; getTableRows leaves it on the QE
        /// line that ends a table block.
        /// </summary>
        int lineNumber;
        string line;
        int frameType;
        int tableType;
        string tableTitle;
        int numNodes;
        int numNodesEnd;
        int nodeReaction1;
        int nodeReaction2;
        int[] memberNo;
        int[] N1;
        int[] N2;
        int[] L9;
        /// <summary>
        /// 1-based column within the output row being built; takeTab uses it to choose between a
        /// tab and a line break.
        /// </summary>
        int myColumnPosition;
        bool listPerCase;
        /// <summary>
        /// True unless the header's third field is "-1".
        /// </summary>
        bool beam;
        bool gridReferences;
        /// <summary>
        /// Always the inverse of listPerCase, so true only when the header's second field is "-1".
        /// </summary>
        bool perNode;
        /// <summary>
        /// False only when frameType is 3.
        /// </summary>
        bool frameType0;

        string[] contents;

        /// <summary>
        /// Only stores the lines and the start index; nothing is parsed until main runs.
        /// </summary>
        public Table(string[] contents, int lineNumber)
        {
            this.contents = contents;
            this.lineNumber = lineNumber;
        }


        /// <summary>
        /// Returns where scanning stopped: one less than the index of a line that is exactly "Z",
        /// or contents.Length if the end is reached. Empty lines and one-character lines other than
        /// "Z" are passed over.
        /// </summary>
        public int main(Progress progress)
        {
            while (lineNumber < contents.Length)
            {

                line = contents[lineNumber];

                if (line.Length > 1)
                {
                    // Only the first two characters are checked, and only QH starts a table; lines
                    // with any other prefix are skipped.
                    switch (line.Substring(0, 2))
                    {
                        case ("QH"):
                            newTable();
                            break;
                    }
                }
                else if (line == "Z")
                {
                    return lineNumber - 1;
                }
                lineNumber++;
                // Reports the index after every line, including after the jump past a whole table
                // block.
                progress.update(lineNumber);
            }
            return lineNumber;
        }


        /// <summary>
        /// setValues must run first because the dispatch and every typeN method read the fields it
        /// sets.
        /// </summary>
        private void newTable()
        {
            setValues();
            getTableType();
        }

        /// <summary>
        /// Any type not listed leaves the header parsed but builds nothing. The cell lines that
        /// follow are then scanned by main and ignored unless one begins with QH.
        /// </summary>
        private void getTableType()
        {
            switch (tableType)
            {
                case 1:
                    type1();
                    break;
                case 2:
                    type2();
                    break;
                case 3:
                    type3();
                    break;
                case 4:
                    type4();
                    break;
                case 5:
                    type5();
                    break;
                case 6:
                    type6();
                    break;
                case 7:
                    type7();
                    break;
                case 8:
                    type8();
                    break;
                case 9:
                    type9();
                    break;
                case 22:
                    type22();
                    break;
                case 25:
                    type25();
                    break;


            }
        }

        /// <summary>
        /// The number passed to getTableRows is the cell count per row; here every 10 cells make
        /// one row.
        /// </summary>
        private void type1()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(10));
            tableRange.typeOneHeader();
            tableRange.typeOneHeadings(tableTitle);
            tableRange.exitTable();
        }

        private void type2()
        {
            TableRange tableRange = new TableRange();
            // The non-beam layout has 8 cells per row and the beam layout 7, each with its own
            // header and headings overload.
            if (!beam)
            {
                tableRange.convertToTable(getTableRows(8));
                tableRange.typeTwoHeader();
                tableRange.typeTwoHeadings(tableTitle, beam);
                tableRange.exitTable();
            }
            else
            {
                tableRange.convertToTable(getTableRows(7));
                tableRange.typeTwoHeaderB();
                tableRange.typeTwoHeadings(tableTitle, perNode, gridReferences, frameType, frameType0);
                tableRange.exitTable();
            }
        }

        private void type3()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(8));
            tableRange.typeThreeHeader();
            tableRange.typeThreeHeadings(tableTitle, perNode, nodeReaction1.ToString(), nodeReaction2.ToString());
            tableRange.exitTable();
        }

        private void type4()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(9));
            tableRange.typeFourHeader();
            tableRange.typeFourHeadings(tableTitle, perNode);
            tableRange.exitTable();
        }

        private void type5()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(11));
            tableRange.typeFiveHeader();
            tableRange.typeFiveHeadings(tableTitle, listPerCase, gridReferences);
            tableRange.exitTable();
        }

        private void type6()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(7));
            tableRange.typeSixHeader();
            tableRange.typeSixHeadings(tableTitle, perNode);
            tableRange.exitTable();
        }

        private void type7()
        {

            TableRange tableRange = new TableRange();
            // Frame type 2 reuses the type three header row with the type seven headings; both
            // branches use 8 cells per row.
            if (frameType == 2)
            {
                tableRange.convertToTable(getTableRows(8));
                tableRange.typeThreeHeader();
                tableRange.typeSevenHeadings(tableTitle, perNode, numNodes.ToString(), numNodesEnd.ToString());
                tableRange.exitTable();
            }
            else
            {
                tableRange.convertToTable(getTableRows(8));
                tableRange.typeSevenHeader();
                tableRange.typeSevenHeadingsB(tableTitle, perNode, numNodes.ToString(), numNodesEnd.ToString());
                tableRange.exitTable();
            }
        }


        private void type8()
        {
            TableRange tableRange = new TableRange();
            // The per-node layout has 14 cells per row. Otherwise rows have 10 cells, and the
            // headings come from the three member groups parsed by setValues instead of the title.
            if (perNode)
            {
                tableRange.convertToTable(getTableRows(14));
                tableRange.typeEightHeader();
                tableRange.typeEightHeadings(tableTitle);
                tableRange.exitTable();
            }
            else
            {
                tableRange.convertToTable(getTableRows(10));
                tableRange.typeEightHeaderB();
                tableRange.typeEightHeadingsB(L9, memberNo, N1, N2);
                tableRange.exitTable();
            }
        }

        private void type9()
        {
            TableRange tableRange = new TableRange();
            // Frame type 4 gives 6 cells per row; any other frame type gives 8.
            if (frameType == 4)
            {
                tableRange.convertToTable(getTableRows(6));
                tableRange.typeNineHeader();
                tableRange.typeNineHeadings(tableTitle, perNode, nodeReaction1.ToString(), nodeReaction2.ToString());
                tableRange.exitTable();
            }
            else
            {
                tableRange.convertToTable(getTableRows(8));
                tableRange.typeNineHeaderB();
                tableRange.typeNineHeadingsB(tableTitle, perNode, nodeReaction1.ToString(), nodeReaction2.ToString());
                tableRange.exitTable();
            }
        }
        private void type22()
        {
            TableRange tableRange = new TableRange();
            // Only the cell count depends on perNode here; the header and headings receive perNode
            // themselves.
            if (perNode)
            {
                tableRange.convertToTable(getTableRows(8));
            }
            else
            {
                tableRange.convertToTable(getTableRows(7));

            }
            tableRange.typeTwentyTwoHeader(perNode);
            tableRange.typeTwentyTwoHeadings(tableTitle, perNode);
            tableRange.exitTable();
        }
        private void type25()
        {
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(getTableRows(11));
            tableRange.typeTwentyFiveHeader();
            tableRange.typeTwentyFiveHeadings(tableTitle);
            tableRange.exitTable();
        }


        /// <summary>
        /// Reads cell lines from the one after the QH line until a line exactly "QE", so the block
        /// must end with QE. Example with 3: QPa, QN, QPb, QPc gives "a", tab, tab, "b", a line
        /// break, then "c" and a tab.
        /// </summary>
        private string getTableRows(int lastColumnIndex)
        {
            string tableString = "";
            myColumnPosition = 1;
            int i = lineNumber + 1;
            while (contents[i] != "QE")
            {
                // QS forces a new row and restarts the column count, however many cells the
                // current row holds.
                if (contents[i] == "QS")
                {
                    tableString = tableString + System.Environment.NewLine;
                    myColumnPosition = 1;
                }
                else if (contents[i] == "QN")
                    tableString += takeTab(lastColumnIndex);
                else if (contents[i].Substring(2) == "Total")
                {
                    // This check comes before the QP check, so any line whose text after the first
                    // two characters is "Total" starts a fresh row with "Total" as its first cell.
                    myColumnPosition = 1;
                    tableString = tableString + System.Environment.NewLine + contents[i].Substring(2) + takeTab(lastColumnIndex);
                }
                else if (contents[i].Substring(0, 2) == "QP")
                    tableString = tableString + contents[i].Substring(2) + takeTab(lastColumnIndex);
                // Lines that match none of the tags add nothing.
                i++;
            }
            // Leaves the cursor on the QE line so that main's increment steps past it.
            lineNumber = i;
            return (tableString);
        }



        /// <summary>
        /// Example with lastColumnIndex 3: positions 1 and 2 return a tab and advance; position 3
        /// returns a line break and resets to 1.
        /// </summary>
        private string takeTab(int lastColumnIndex)
        {

            if (myColumnPosition != lastColumnIndex)
            {
                myColumnPosition++;
                return ("\t");
            }
            else
            {
                myColumnPosition = 1;
                return (System.Environment.NewLine);
            }
        }

        /// <summary>
        /// Only "-1" reads as false; any other text, including an empty one, reads as true.
        /// </summary>
        private bool convertToBool(string value)
        {
            if (value == "-1")
                return false;
            else
                return true;
        }

        /// <summary>
        /// Only "0" reads as false.
        /// </summary>
        private bool convertToBoolGR(string value)
        {
            if (value == "0")
                return false;
            else
                return true;
        }

        /// <summary>
        /// Needs at least 22 pipe-separated fields after the tag, and int.Parse throws on a
        /// non-numeric one. Example: a header beginning "QH1|-1|" gives frameType 1, frameType0
        /// true, listPerCase false and perNode true.
        /// </summary>
        private void setValues()
        {
            memberNo = new int[3];
            N1 = new int[3];
            N2 = new int[3];
            L9 = new int[3];
            // The first two characters are the QH tag.
            string[] values = line.Substring(2).Split('|');

            frameType = int.Parse(values[0]);
            if (frameType == 3)
                frameType0 = false;
            else
                frameType0 = true;

            listPerCase = convertToBool(values[1]);
            beam = convertToBool(values[2]);
            gridReferences = convertToBoolGR(values[3]);
            tableType = int.Parse(values[4]);
            tableTitle = values[5];
            numNodes = int.Parse(values[6]);
            numNodesEnd = int.Parse(values[7]);
            nodeReaction1 = int.Parse(values[8]);
            nodeReaction2 = int.Parse(values[9]);
            // Fields 10 to 21 hold three groups of four numbers, read as memberNo, N1, N2, L9 for
            // each group.
            int currentPos = 9;
            for (int i = 0; i < 3; i++)
            {
                currentPos++;
                memberNo[i] = int.Parse(values[currentPos]);
                currentPos++;
                N1[i] = int.Parse(values[currentPos]);
                currentPos++;
                N2[i] = int.Parse(values[currentPos]);
                currentPos++;
                L9[i] = int.Parse(values[currentPos]);
            }
            perNode = !listPerCase;
        }


        /// <summary>
        /// Walks the document's tables from the 1-based index start and, in tables of at most four
        /// columns, merges overlong cells row by row into blank neighbours. An exception is logged
        /// and ends the whole pass, so later tables stay as they are.
        /// </summary>
        public static void cleanUp(int start=1)
        {

            try
            {
                Microsoft.Office.Interop.Word.Tables tables = Selection.get().Document.Tables;
                for (int t = start; t <= tables.Count; t++)
                {
                    if (tables[t].Columns.Count <= 4)
                    {
                        for (int row = 1; row <= tables[t].Rows.Count; row++)
                        {
                            // Thresholds are reset for each row because merge shrinks the list as
                            // it combines cells.
                            resetMax();
                            // merge lowers the static numberColumns, so this loop's bound shrinks
                            // as cells are merged.
                            numberColumns = numberCells(t, row);
                            for (int c = 1; c<numberColumns; c++)
                            {
                                merge(t, row, c);
                            }
                        }
                    }
                }
            }
            catch(Exception e)
            {
                Log.write(e, "Table_cleanUp()");
            }
        }

        private static int numberColumns=1;

        /// <summary>
        /// Merges cell c with cell c+1 when c's text exceeds max[c] and the next cell is blank,
        /// then retries c to absorb further blanks. Example: 45 characters in cell 1 (over 40) and
        /// an empty cell 2 merge, max becomes 0, 92, 15, 15, and the retry stops since 45 is not
        /// over 92.
        /// </summary>
        private static void merge(int i, int r, int c)
        {
            Microsoft.Office.Interop.Word.Tables tables = Selection.get().Document.Tables;

                string cell = tables[i].Cell(r, c).Range.Text;

                if (cell.Length > max[c] && numberCells(i, r) >= c + 1)
                {
                    string mergeCell = tables[i].Cell(r, c + 1).Range.Text;
                    // Word cell text ends with a carriage return and character 7, so that exact
                    // text counts as blank, as does whitespace-only text.
                    if (mergeCell.Trim() == "" || mergeCell == "\r"+(char)7)
                    {
                        tables[i].Cell(r, c).Merge(tables[i].Cell(r, c + 1));
                        numberColumns --;
                        tables[i].Cell(r, c).Range.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft;
                        // Summing the thresholds and removing the absorbed entry keeps max indexed
                        // like the row's remaining cells.
                        max[c] = max[c] + max[c + 1];
                        max.RemoveAt(c + 1);
                        merge(i, r, c);
                    }
                }
        }

        /// <summary>
        /// Returns the cell count of row r in table i, both 1-based.
        /// </summary>
        private static int numberCells(int i,int r)
        {
            int cellC = 0;
            Microsoft.Office.Interop.Word.Tables tables = Selection.get().Document.Tables;
            for (int c = 0; c <tables[i].Rows[r].Cells.Count;c++ )
            {
                cellC++;
            }
            return cellC;
        }

        /// <summary>
        /// Per-column length limits for merge; entry 0 is unused so that indexes match Word's
        /// 1-based column numbers.
        /// </summary>
        private static List<int> max;

        private static void resetMax()
        {
            max = new List<int>();
            max.Add(0);//dummy for alignment
            max.Add(40);
            max.Add(52);
            max.Add(15);
            max.Add(15);
        }


        /// <summary>
        /// Same cleanup for one given table, but without a try/catch, so Word errors reach the
        /// caller.
        /// </summary>
        public static void cleanUp(Microsoft.Office.Interop.Word.Table myTable)
        {
            if (myTable.Columns.Count <= 4)
            {
                for (int row = 1; row <= myTable.Rows.Count; row++)
                {
                    resetMax();
                    numberColumns = numberCells(myTable, row);
                    for (int c = 1; c < numberColumns; c++)
                    {
                        merge(myTable, row, c);
                    }
                }
            }
        }

        private static void merge(Microsoft.Office.Interop.Word.Table myTable, int r, int c)
        {
            string cell = myTable.Cell(r, c).Range.Text;

            if (cell.Length > max[c] && numberCells(myTable, r) >= c + 1)
            {
                string mergeCell = myTable.Cell(r, c + 1).Range.Text;
                if (mergeCell.Trim() == "" || mergeCell == "\r" + (char)7)
                {
                    myTable.Cell(r, c).Merge(myTable.Cell(r, c + 1));
                    numberColumns--;
                    myTable.Cell(r, c).Range.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft;
                    max[c] = max[c] + max[c + 1];
                    max.RemoveAt(c + 1);
                    merge(myTable, r, c);
                }
            }
        }

        private static int numberCells(Microsoft.Office.Interop.Word.Table myTable, int r)
        {
            int cellC = 0;
            for (int c = 0; c < myTable.Rows[r].Cells.Count; c++)
            {
                cellC++;
            }
            return cellC;
        }

    }
}
