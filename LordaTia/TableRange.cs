/*
 * Builds the heading part of Word tables through the Office interop API. The constructor records a
 * zero-length range at the selection start. Each typeXHeader method adds rows above the table held
 * in myTable and merges cells into a title row and grouped heading cells. The headings method of
 * the same number then writes captions into the resulting cells by row and cell index, and shades
 * them through styleHeadings. Row-2 cell indices change with every horizontal merge, so a headings
 * method only lines up after its header method has run. Private helpers split a flat list into
 * column widths and headings, adjust column widths and set borders, and exitTable moves the
 * selection past the table.
 */
namespace LordaTia
{
    using Microsoft.Office.Interop.Word;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;

    internal partial class TableRange
    {
        /// <summary>
        /// Flat input that getColumnsWidthsAndText reads in groups of three: the first item of each
        /// group is a column width, the second its heading, and the third is skipped.
        /// </summary>
        private List<string> tableData;
        /// <summary>
        /// Width strings parsed with float.Parse in setColumnWidthsAndText, so each must be a
        /// number in the current culture's format; entry i pairs with columnHeadings[i].
        /// </summary>
        private List<string> columnWidths;
        private List<string> columnHeadings;
        /// <summary>
        /// Zero-length range set by the constructor at the selection start.
        /// </summary>
        private Microsoft.Office.Interop.Word.Range myRange;
        /// <summary>
        /// Table that every header, headings and formatting method works on; all of them index its
        /// cells from 1 and need it to refer to a table before they run.
        /// </summary>
        private Microsoft.Office.Interop.Word.Table myTable;

        /// <summary>
        /// Both ends of the range are set to the selection's Start, so the range is collapsed at
        /// the caret even when text is selected; the selection's End is not used.
        /// </summary>
        public TableRange()
        {
            int start = Selection.@get().Start;
            object rangeStart = start;
            object rangeEnd = start;
            // The locals are typed object because the interop Range call takes ref object
            // parameters.
            this.myRange = Globals.ThisDocument.Application.ActiveDocument.Range(ref rangeStart, ref rangeEnd);
        }

        /// <summary>
        /// Adds three rows above the table, merges row 1 across columns 1-10 into a title, and
        /// builds a two-row heading band below it; the table needs at least ten columns.
        /// </summary>
        public void typeOneHeader()
        {
            // addRowsForHeaders(2) inserts three rows, so the table's former first row becomes row
            // 4.
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 10));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(2, 5));
            // After cells 2-5 of row 2 merge, row 2 holds 1, [2-5], 6, 7, 8, 9, 10. Cell(2,3) is
            // therefore old column 6, merged down into row 3, and the next call's Cell(2,4)
            // through Cell(2,7) covers old columns 7-10. Row 2 ends with the four cells
            // typeOneHeadings fills.
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(3, 6));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(2, 7));
        }

        /// <summary>
        /// Title over eight columns, then row 2 merges worked from the right so that cells still to
        /// be merged keep their original indices. Row 2 ends as 1, 2, [3-4], [5-6], 7, 8: six
        /// cells, with columns 1, 2, 7 and 8 each merged down through row 3.
        /// </summary>
        public void typeTwoHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 8));
            this.myTable.Cell(2, 8).Merge(this.myTable.Cell(3, 8));
            this.myTable.Cell(2, 7).Merge(this.myTable.Cell(3, 7));
            this.myTable.Cell(2, 5).Merge(this.myTable.Cell(2, 6));
            // Merge is called on cell 4 with cell 3, the reverse of the other calls; the merged
            // cell covers the same two columns either way.
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(2, 3));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(3, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Adds two rows and merges row 1 across columns 1-7 into a title cell; row 2 stays
        /// unmerged.
        /// </summary>
        public void typeTwoHeaderB()
        {
            this.addRowsForHeaders(1);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 7));
        }

        /// <summary>
        /// Row 2 becomes 1, [2-4], 5, [6-8]. Cells 6-8 merge first, so when cells 2-4 merge the
        /// right group is already one cell and cell 5 is untouched; columns 1 and 5 also span down
        /// into row 3. typeThreeHeadings writes into these four cells.
        /// </summary>
        public void typeThreeHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 8));
            this.myTable.Cell(2, 8).Merge(this.myTable.Cell(2, 6));
            this.myTable.Cell(2, 5).Merge(this.myTable.Cell(3, 5));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(2, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// After Cell(2,2) merges with Cell(2,5), row 2 is 1, [2-5], 6, 7, 8, 9. The next call's
        /// Cell(2,3) and Cell(2,6) are therefore old columns 6 and 9, and it merges columns 6-9.
        /// Row 2 ends with three cells, the first merged down, matching typeFourHeadings; nine
        /// columns are needed.
        /// </summary>
        public void typeFourHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 9));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(2, 5));
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(2, 6));
        }

        /// <summary>
        /// Eleven-column layout built right to left. Column 11 is merged down, columns 9-10, 7-8
        /// and 5-6 are paired in row 2, and columns 4 down to 1 are each merged down into row 3.
        /// Row 2 ends with eight cells, the ones typeFiveHeadings fills, and its row-3 x-x/y-y
        /// labels sit under the paired groups.
        /// </summary>
        public void typeFiveHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 11));
            this.myTable.Cell(2, 11).Merge(this.myTable.Cell(3, 11));
            this.myTable.Cell(2, 10).Merge(this.myTable.Cell(2, 9));
            this.myTable.Cell(2, 8).Merge(this.myTable.Cell(2, 7));
            this.myTable.Cell(2, 6).Merge(this.myTable.Cell(2, 5));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(3, 4));
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(3, 3));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(3, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Row 2 collapses to three cells under a seven-column title: 1 (merged down), [2-4] and
        /// [5-7].
        /// </summary>
        public void typeSixHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 7));
            this.myTable.Cell(2, 7).Merge(this.myTable.Cell(2, 5));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(2, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Row 2 becomes 1, [2-4], 5, [6-8], with columns 1 and 5 merged down. The vertical merges
        /// and the right-hand group come before the 2-4 merge, so indices 5 and 6 still name the
        /// original columns when they are used.
        /// </summary>
        public void typeSevenHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 8));
            this.myTable.Cell(2, 5).Merge(this.myTable.Cell(3, 5));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
            this.myTable.Cell(2, 6).Merge(this.myTable.Cell(2, 8));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(2, 4));
        }

        /// <summary>
        /// Fourteen-column title, then two horizontal pairs in row 2. The first merge (columns 2-3)
        /// removes one cell from row 2, so Cell(2,8) and Cell(2,9) in the second call are original
        /// columns 9 and 10. Row 2 ends with twelve cells, matching the twelve captions of
        /// typeEightHeadings.
        /// </summary>
        public void typeEightHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 14));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(2, 3));
            this.myTable.Cell(2, 8).Merge(this.myTable.Cell(2, 9));
        }

        /// <summary>
        /// No title row here. Row 1 splits into groups [2-4], [5-7] and [8-10], row 2 into pairs
        /// [3-4], [6-7] and [9-10], and column 1 is merged down through all three new rows. Each
        /// group is one member's block as typeEightHeadingsB fills it, and merges run right to left
        /// so indices not yet used keep naming original columns. Needs ten columns.
        /// </summary>
        public void typeEightHeaderB()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 8).Merge(this.myTable.Cell(1, 10));
            this.myTable.Cell(1, 5).Merge(this.myTable.Cell(1, 7));
            this.myTable.Cell(1, 2).Merge(this.myTable.Cell(1, 4));
            this.myTable.Cell(2, 9).Merge(this.myTable.Cell(2, 10));
            this.myTable.Cell(2, 6).Merge(this.myTable.Cell(2, 7));
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(2, 4));
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Six-column variant: row 2 becomes 1, [2-3], 4, [5-6], with columns 1 and 4 merged down,
        /// matching the four row-2 cells of typeNineHeadings.
        /// </summary>
        public void typeNineHeader()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 6));
            this.myTable.Cell(2, 6).Merge(this.myTable.Cell(2, 5));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(3, 4));
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(2, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Same merges, in the same order, as typeSevenHeader.
        /// </summary>
        public void typeNineHeaderB()
        {
            this.addRowsForHeaders(2);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 8));
            this.myTable.Cell(2, 5).Merge(this.myTable.Cell(3, 5));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
            this.myTable.Cell(2, 6).Merge(this.myTable.Cell(2, 8));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(2, 4));
        }

        /// <summary>
        /// With perNode false, one row is added and columns 1-7 merge into a title, so the row-2
        /// captions go into the table's former first row. With perNode true, the result is the same
        /// three-row layout as typeTwoHeader.
        /// </summary>
        public void typeTwentyTwoHeader(bool perNode)
        {
            if (!perNode)
            {
                // An argument of 0 still adds one row, because addRowsForHeaders loops from 0 up
                // to its argument inclusive.
                this.addRowsForHeaders(0);
                this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 7));
            }
            else
            {
                this.addRowsForHeaders(2);
                this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 8));
                this.myTable.Cell(2, 8).Merge(this.myTable.Cell(3, 8));
                this.myTable.Cell(2, 7).Merge(this.myTable.Cell(3, 7));
                this.myTable.Cell(2, 5).Merge(this.myTable.Cell(2, 6));
                this.myTable.Cell(2, 3).Merge(this.myTable.Cell(2, 4));
                this.myTable.Cell(2, 2).Merge(this.myTable.Cell(3, 2));
                this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
            }
        }

        /// <summary>
        /// Two rows are added, so the merges that reach row 3 work on the row that was the table's
        /// first before the call. Otherwise the layout follows typeFiveHeader: an eleven-column
        /// title, column 11 and columns 1-4 merged down, and columns 5-6, 7-8 and 9-10 paired in
        /// row 2. That leaves eight row-2 cells for typeTwentyFiveHeadings.
        /// </summary>
        public void typeTwentyFiveHeader()
        {
            this.addRowsForHeaders(1);
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 11));
            this.myTable.Cell(2, 11).Merge(this.myTable.Cell(3, 11));
            this.myTable.Cell(2, 9).Merge(this.myTable.Cell(2, 10));
            this.myTable.Cell(2, 7).Merge(this.myTable.Cell(2, 8));
            this.myTable.Cell(2, 5).Merge(this.myTable.Cell(2, 6));
            this.myTable.Cell(2, 4).Merge(this.myTable.Cell(3, 4));
            this.myTable.Cell(2, 3).Merge(this.myTable.Cell(3, 3));
            this.myTable.Cell(2, 2).Merge(this.myTable.Cell(3, 2));
            this.myTable.Cell(2, 1).Merge(this.myTable.Cell(3, 1));
        }

        /// <summary>
        /// Row 2 captions use the post-merge indices (four cells). Row 3 labels skip indices 1 and
        /// 6, the columns merged down from row 2 by typeOneHeader.
        /// </summary>
        public void typeOneHeadings(string tableTitle)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 2).Range.Text = "Nodal Def. (mm and degrees)";
            this.myTable.Cell(2, 4).Range.Text = "Nodal Def. (mm and degrees)";
            this.myTable.Cell(2, 1).Range.Text = "Node";
            this.myTable.Cell(2, 3).Range.Text = "Node";
            this.myTable.Cell(3, 2).Range.Text = "δX →";
            this.myTable.Cell(3, 3).Range.Text = "δY ↑";
            this.myTable.Cell(3, 4).Range.Text = "θZ ↗";
            this.myTable.Cell(3, 5).Range.Text = "δXY";
            this.myTable.Cell(3, 7).Range.Text = "δX →";
            this.myTable.Cell(3, 8).Range.Text = "δY ↑";
            this.myTable.Cell(3, 9).Range.Text = "θZ ↗";
            this.myTable.Cell(3, 10).Range.Text = "δXY";
            // The four numbers are start row, start cell, end row and end cell. The styled range
            // runs in document order from the start of Cell(1,1) to the end of Cell(3,10), so it
            // covers all three heading rows.
            this.styleHeadings(true, new int[] { 1, 1, 3, 10 });
        }

        /// <summary>
        /// Captions for the typeTwoHeader layout: six row-2 cells, with End 1/End 2 labels written
        /// into row 3 cells 3-6 under the two paired groups.
        /// </summary>
        public void typeTwoHeadings(string tableTitle, bool beam)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = "Span No.";
            this.myTable.Cell(2, 2).Range.Text = "Axial Force (kN)";
            this.myTable.Cell(2, 3).Range.Text = "Shear Force (kN)";
            this.myTable.Cell(2, 4).Range.Text = "Bending Moment (kNm)";
            this.myTable.Cell(2, 5).Range.Text = "Maximum Moment (kNm)";
            this.myTable.Cell(2, 6).Range.Text = "Maximum Deflection (mm@m)";
            this.myTable.Cell(3, 3).Range.Text = "End 1";
            this.myTable.Cell(3, 4).Range.Text = "End 2";
            this.myTable.Cell(3, 5).Range.Text = "End 1";
            this.myTable.Cell(3, 6).Range.Text = "End 2";
            // Styling is done in two ranges: the title plus row 2 through cell 6, then only row 3
            // cells 3 through 6.
            this.styleHeadings(true, new int[] { 1, 1, 2, 6 });
            this.styleHeadings(true, new int[] { 3, 3, 3, 6 });
        }

        /// <summary>
        /// With perNode set, the first caption is "Load Case No.". Otherwise it is "Level No." for
        /// gridReferences with frameType 3 and "Member No." in every other case. frameType0 swaps
        /// the third caption from axial force to torque.
        /// </summary>
        public void typeTwoHeadings(string tableTitle, bool perNode, bool gridReferences, int frameType, bool frameType0)
        {
            string memberHeading = (gridReferences && (frameType == 3)) ? "Level No." : "Member No.";
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Load Case No." : memberHeading;
            this.myTable.Cell(2, 2).Range.Text = "Node End1 End2";
            this.myTable.Cell(2, 3).Range.Text = frameType0 ? "Torque Moment (kNm)" : "Axial Force (kN)";
            this.myTable.Cell(2, 4).Range.Text = "Shear Force (kN)";
            this.myTable.Cell(2, 5).Range.Text = "Bending Moment (kNm)";
            this.myTable.Cell(2, 6).Range.Text = "Maximum Moment (kNm @m)";
            this.myTable.Cell(2, 7).Range.Text = "Maximum Deflection (mm@m)";
            // Styling stops at row 2 cell 7, so no row-3 cells are shaded here.
            this.styleHeadings(true, new int[] { 1, 1, 2, 7 });
        }

        /// <summary>
        /// With perNode true, each reaction group's caption is "Node" with nodeReaction1 or
        /// nodeReaction2 appended directly, with no separator. With it false, both groups read the
        /// same support-reactions text and the id columns read "Load Case". Row 3 labels use cells
        /// 2-4 and 6-8, skipping 1 and 5, the columns typeThreeHeader merges down.
        /// </summary>
        public void typeThreeHeadings(string tableTitle, bool perNode, string nodeReaction1, string nodeReaction2)
        {
            string reactionsCaption1 = perNode ? ("Node" + nodeReaction1) : "Support Reactions (kN and kNm)";
            string reactionsCaption2 = perNode ? ("Node" + nodeReaction2) : "Support Reactions (kN and kNm)";
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 2).Range.Text = reactionsCaption1;
            this.myTable.Cell(2, 3).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 4).Range.Text = reactionsCaption2;
            this.myTable.Cell(3, 2).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 3).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 4).Range.Text = "Mz ↗ (kNm)";
            this.myTable.Cell(3, 6).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 7).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 8).Range.Text = "Mz ↗ (kNm)";
            this.styleHeadings(true, new int[] { 1, 1, 3, 8 });
        }

        /// <summary>
        /// Captions for typeFourHeader's three row-2 cells. Row 3 cells 2-9 get four displacement
        /// labels followed by four rotation labels.
        /// </summary>
        public void typeFourHeadings(string tableTitle, bool perNode)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 2).Range.Text = "Nodal Displacements (mm)";
            this.myTable.Cell(2, 3).Range.Text = "Nodal Rotation (degrees)";
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(3, 2).Range.Text = "δX →";
            this.myTable.Cell(3, 3).Range.Text = "δY ↑";
            this.myTable.Cell(3, 4).Range.Text = "δZ ↗";
            this.myTable.Cell(3, 5).Range.Text = "δXYZ";
            this.myTable.Cell(3, 6).Range.Text = "θX →";
            this.myTable.Cell(3, 7).Range.Text = "θY ↑";
            this.myTable.Cell(3, 8).Range.Text = "θZ ↗";
            this.myTable.Cell(3, 9).Range.Text = "θXYZ";
            this.styleHeadings(true, new int[] { 1, 1, 3, 9 });
        }

        /// <summary>
        /// listPerCase picks "Load Case" for the first caption; otherwise gridReferences chooses
        /// "Level No." over "Member No.". Row 3 gets x-x/y-y pairs in cells 5-10, under the three
        /// paired row-2 groups that typeFiveHeader builds.
        /// </summary>
        public void typeFiveHeadings(string tableTitle, bool listPerCase, bool gridReferences)
        {
            string memberHeading = gridReferences ? "Level No." : "Member No.";
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = listPerCase ? "Load Case" : memberHeading;
            this.myTable.Cell(2, 2).Range.Text = "Node End1 End2";
            this.myTable.Cell(2, 3).Range.Text = "Axial Force (kN)";
            this.myTable.Cell(2, 4).Range.Text = "Torque Moment (kNm)";
            this.myTable.Cell(2, 5).Range.Text = "Shear Force (kN)";
            this.myTable.Cell(2, 6).Range.Text = "Bending Moment (kNm)";
            this.myTable.Cell(2, 7).Range.Text = "Maximum Moment (kNm @ m)";
            this.myTable.Cell(2, 8).Range.Text = "Max Def (mm @ m)";
            this.myTable.Cell(3, 5).Range.Text = "x-x";
            this.myTable.Cell(3, 6).Range.Text = "y-y";
            this.myTable.Cell(3, 7).Range.Text = "x-x";
            this.myTable.Cell(3, 8).Range.Text = "y-y";
            this.myTable.Cell(3, 9).Range.Text = "x-x";
            this.myTable.Cell(3, 10).Range.Text = "y-y";
            this.styleHeadings(true, new int[] { 1, 1, 2, 8 });
            // The second styled range covers only the row-3 axis labels in cells 5 to 10, because
            // the first range stops at row 2 cell 8.
            this.styleHeadings(true, new int[] { 3, 5, 3, 10 });
        }

        /// <summary>
        /// Captions for the typeSixHeader layout: an id column, a three-column directional group
        /// and a three-column moment group, labelled in row 3 cells 2-7.
        /// </summary>
        public void typeSixHeadings(string tableTitle, bool perNode)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 2).Range.Text = "Directional Reactions (kN)";
            this.myTable.Cell(2, 3).Range.Text = "Moment Reactions (kNm)";
            this.myTable.Cell(3, 2).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 3).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 4).Range.Text = "Rz ↗ (kN)";
            this.myTable.Cell(3, 5).Range.Text = "Mx → (kN)";
            this.myTable.Cell(3, 6).Range.Text = "My ↑ (kN)";
            this.myTable.Cell(3, 7).Range.Text = "Mz ↗ (kN)";
            this.styleHeadings(true, new int[] { 1, 1, 3, 7 });
        }

        /// <summary>
        /// The first column caption is always "Node". perNode only changes the two group captions,
        /// which then read "Node" + numNodes (or numNodesEnd) + " Displacements" with no space
        /// after "Node".
        /// </summary>
        public void typeSevenHeadings(string tableTitle, bool perNode, string numNodes, string numNodesEnd)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = "Node";
            this.myTable.Cell(2, 2).Range.Text = perNode ? ("Node" + numNodes + " Displacements") : "Nodal Displacements (mm)";
            this.myTable.Cell(2, 3).Range.Text = "Node";
            this.myTable.Cell(2, 4).Range.Text = perNode ? ("Node" + numNodesEnd + " Displacements") : "Nodal Displacements (mm)";
            this.myTable.Cell(3, 2).Range.Text = "δX →";
            this.myTable.Cell(3, 3).Range.Text = "δY ↑";
            this.myTable.Cell(3, 4).Range.Text = "δXY";
            this.myTable.Cell(3, 6).Range.Text = "δX →";
            this.myTable.Cell(3, 7).Range.Text = "δY ↑";
            this.myTable.Cell(3, 8).Range.Text = "δXY";
            this.styleHeadings(true, new int[] { 1, 1, 3, 8 });
        }

        /// <summary>
        /// Unlike typeSevenHeadings, perNode here also switches both id captions between "Node" and
        /// "Load Case". The group captions put spaces around the node text and end in "(mm)".
        /// </summary>
        public void typeSevenHeadingsB(string tableTitle, bool perNode, string numNodes, string numNodesEnd)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 3).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 4).Range.Text = perNode ? ("Node " + numNodesEnd + " Displacements (mm)") : "Nodal Displacements (mm)";
            this.myTable.Cell(2, 2).Range.Text = perNode ? ("Node " + numNodes + " Displacements (mm)") : "Nodal Displacements (mm)";
            this.myTable.Cell(3, 2).Range.Text = "δX →";
            this.myTable.Cell(3, 3).Range.Text = "δY ↑";
            this.myTable.Cell(3, 4).Range.Text = "δXY";
            this.myTable.Cell(3, 6).Range.Text = "δX →";
            this.myTable.Cell(3, 7).Range.Text = "δY ↑";
            this.myTable.Cell(3, 8).Range.Text = "δXY";
            this.styleHeadings(true, new int[] { 1, 1, 3, 8 });
        }

        /// <summary>
        /// Twelve row-2 captions, written right to left over typeEightHeader's twelve cells, form
        /// two identical six-cell blocks: member, node ends, force, stress, length and C/T. Strings
        /// with "\r\n" put the second part on a new paragraph inside the cell.
        /// </summary>
        public void typeEightHeadings(string tableTitle)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 12).Range.Text = "C \r\nT";
            this.myTable.Cell(2, 11).Range.Text = "Length (m)";
            this.myTable.Cell(2, 10).Range.Text = "Stress \r\n(N/mm²)";
            this.myTable.Cell(2, 9).Range.Text = "Force (kN)";
            this.myTable.Cell(2, 8).Range.Text = "Nodes \r\nEnd 1-2";
            this.myTable.Cell(2, 7).Range.Text = "Member";
            this.myTable.Cell(2, 6).Range.Text = "C \r\nT";
            this.myTable.Cell(2, 5).Range.Text = "Length (m)";
            this.myTable.Cell(2, 4).Range.Text = "Stress \r\n(N/mm²)";
            this.myTable.Cell(2, 3).Range.Text = "Force (kN)";
            this.myTable.Cell(2, 2).Range.Text = "Nodes \r\nEnd 1-2";
            this.myTable.Cell(2, 1).Range.Text = "Member";
            this.styleHeadings(true, new int[] { 1, 1, 2, 12 });
        }

        /// <summary>
        /// Each array is read at indices 0, 1 and 2, so all four need at least three elements.
        /// Index 0 feeds the leftmost block of the typeEightHeaderB layout (row 1 cell 2, row 2
        /// cells 2-3, row 3 cells 2-4), index 1 the middle block and index 2 the right.
        /// </summary>
        public void typeEightHeadingsB(int[] L9, int[] memberNumber, int[] N1, int[] N2)
        {
            this.myTable.Cell(1, 4).Range.Text = "Member Forces (Member " + memberNumber[2].ToString().Trim() + ")";
            this.myTable.Cell(1, 3).Range.Text = "Member Forces (Member " + memberNumber[1].ToString().Trim() + ")";
            this.myTable.Cell(1, 2).Range.Text = "Member Forces (Member " + memberNumber[0].ToString().Trim() + ")";
            this.myTable.Cell(2, 6).Range.Text = "Nodes \r\n" + N1[2].ToString().Trim() + "-" + N2[2].ToString().Trim();
            this.myTable.Cell(2, 4).Range.Text = "Nodes \r\n" + N1[1].ToString().Trim() + "-" + N2[1].ToString().Trim();
            this.myTable.Cell(2, 2).Range.Text = "Nodes \r\n" + N1[0].ToString().Trim() + "-" + N2[0].ToString().Trim();
            // The custom format "##0.000 m" keeps at least one integer digit, three decimals and
            // the literal " m", so a length of 12 prints "L = 12.000 m".
            this.myTable.Cell(2, 7).Range.Text = "L = " + L9[2].ToString("##0.000 m");
            this.myTable.Cell(2, 5).Range.Text = "L = " + L9[1].ToString("##0.000 m");
            this.myTable.Cell(2, 3).Range.Text = "L = " + L9[0].ToString("##0.000 m");
            this.myTable.Cell(3, 9).Range.Text = "Stress (N/mm²)";
            this.myTable.Cell(3, 6).Range.Text = "Stress (N/mm²)";
            this.myTable.Cell(3, 3).Range.Text = "Stress (N/mm²)";
            this.myTable.Cell(3, 8).Range.Text = "Force (kN)";
            this.myTable.Cell(3, 5).Range.Text = "Force (kN)";
            this.myTable.Cell(3, 2).Range.Text = "Force (kN)";
            this.myTable.Cell(3, 10).Range.Text = "C/T";
            this.myTable.Cell(3, 7).Range.Text = "C/T";
            this.myTable.Cell(3, 4).Range.Text = "C/T";
            this.styleHeadings(true, new int[] { 1, 1, 3, 10 });
        }

        /// <summary>
        /// Two-component version of typeThreeHeadings: each group has Rx and Ry only, in row 3
        /// cells 2-3 and 5-6, and the per-node captions put a space after "Node".
        /// </summary>
        public void typeNineHeadings(string tableTitle, bool perNode, string nodeReaction1, string nodeReaction2)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 2).Range.Text = perNode ? ("Node " + nodeReaction1) : "Support Reactions (kN)";
            this.myTable.Cell(2, 3).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 4).Range.Text = perNode ? ("Node " + nodeReaction2) : "Support Reactions (kN)";
            this.myTable.Cell(3, 2).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 3).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 5).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 6).Range.Text = "Ry ↑ (kN)";
            this.styleHeadings(true, new int[] { 1, 1, 3, 6 });
        }

        /// <summary>
        /// Three-component version with Rx, Ry and Rz in row 3 cells 2-4 and 6-8; the row-2
        /// captions match typeNineHeadings.
        /// </summary>
        public void typeNineHeadingsB(string tableTitle, bool perNode, string nodeReaction1, string nodeReaction2)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 2).Range.Text = perNode ? ("Node " + nodeReaction1) : "Support Reactions (kN)";
            this.myTable.Cell(2, 3).Range.Text = perNode ? "Node" : "Load Case";
            this.myTable.Cell(2, 4).Range.Text = perNode ? ("Node " + nodeReaction2) : "Support Reactions (kN)";
            this.myTable.Cell(3, 2).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 3).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 4).Range.Text = "Rz ↗ (kN)";
            this.myTable.Cell(3, 6).Range.Text = "Rx → (kN)";
            this.myTable.Cell(3, 7).Range.Text = "Ry ↑ (kN)";
            this.myTable.Cell(3, 8).Range.Text = "Rz ↗ (kN)";
        }

        /// <summary>
        /// With perNode false, fills the typeTwentyTwoHeader(false) layout: a title and one caption
        /// row of seven cells. With perNode true, fills the three-row layout with six row-2
        /// captions, and row 3 cells 3-6 get End 1, End 2, Node 1 and Node 2.
        /// </summary>
        public void typeTwentyTwoHeadings(string tableTitle, bool perNode)
        {
            if (!perNode)
            {
                this.myTable.Cell(1, 1).Range.Text = tableTitle;
                this.myTable.Cell(2, 1).Range.Text = "Member No.";
                this.myTable.Cell(2, 2).Range.Text = "Node\r\nEnd 1\r\nEnd 2";
                this.myTable.Cell(2, 3).Range.Text = "Axial Force (kN)";
                this.myTable.Cell(2, 4).Range.Text = "Shear Force (kN)";
                this.myTable.Cell(2, 5).Range.Text = "Bending Moment (kNm)";
                this.myTable.Cell(2, 6).Range.Text = "Maximum Moment (kNm)";
                this.myTable.Cell(2, 7).Range.Text = "Maximum Deflection (mm @ m)";
                this.styleHeadings(true, new int[] { 1, 1, 2, 7 });
            }
            else
            {
                this.myTable.Cell(1, 1).Range.Text = tableTitle;
                this.myTable.Cell(2, 1).Range.Text = "Span No.";
                this.myTable.Cell(2, 2).Range.Text = "Axial Force (kN)";
                this.myTable.Cell(2, 3).Range.Text = "Shear Force (kN)";
                this.myTable.Cell(3, 3).Range.Text = "End 1";
                this.myTable.Cell(3, 4).Range.Text = "End 2";
                this.myTable.Cell(2, 4).Range.Text = "Bending Moment (kNm)";
                this.myTable.Cell(3, 5).Range.Text = "Node 1";
                this.myTable.Cell(3, 6).Range.Text = "Node 2";
                this.myTable.Cell(2, 5).Range.Text = "Maximum Moment (kNm)";
                this.myTable.Cell(2, 6).Range.Text = "Maximum Deflection (mm @ m)";
                this.styleHeadings(true, new int[] { 1, 1, 2, 6 });
                this.styleHeadings(true, new int[] { 3, 3, 3, 6 });
            }
        }

        /// <summary>
        /// Same captions and styling as typeFiveHeadings with listPerCase and gridReferences both
        /// false, for the typeTwentyFiveHeader layout.
        /// </summary>
        public void typeTwentyFiveHeadings(string tableTitle)
        {
            this.myTable.Cell(1, 1).Range.Text = tableTitle;
            this.myTable.Cell(2, 1).Range.Text = "Member No.";
            this.myTable.Cell(2, 2).Range.Text = "Node\r\nEnd 1\r\nEnd 2";
            this.myTable.Cell(2, 3).Range.Text = "Axial Force (kN)";
            this.myTable.Cell(2, 4).Range.Text = "Torque Moment (kNm)";
            this.myTable.Cell(2, 5).Range.Text = "Shear Force (kN)";
            this.myTable.Cell(2, 6).Range.Text = "Bending Moment (kNm)";
            this.myTable.Cell(2, 7).Range.Text = "Maximum Moment (kNm @ m)";
            this.myTable.Cell(2, 8).Range.Text = "Max Def (mm @ m)";
            this.myTable.Cell(3, 5).Range.Text = "x-x";
            this.myTable.Cell(3, 6).Range.Text = "y-y";
            this.myTable.Cell(3, 7).Range.Text = "x-x";
            this.myTable.Cell(3, 8).Range.Text = "y-y";
            this.myTable.Cell(3, 9).Range.Text = "x-x";
            this.myTable.Cell(3, 10).Range.Text = "y-y";
            this.styleHeadings(true, new int[] { 1, 1, 2, 8 });
            this.styleHeadings(true, new int[] { 3, 5, 3, 10 });
        }

        /// <summary>
        /// Column 5 of the converted table carries per-row format flags. A row whose column-5 text
        /// contains "B" becomes bold and one containing "I" italic, so "BI" gives both; the test is
        /// case-sensitive. Row 1 is skipped by starting the loop at 2.
        /// </summary>
        public void typeEleven(string rows)
        {
            this.convertToTable(rows);
            for (int i = 2; i <= this.myTable.Rows.Count; i++)
            {
                if (this.myTable.Cell(i, 5).Range.Text.Contains("B"))
                {
                    this.myTable.Rows[i].Range.Font.Bold = 1;
                }
                if (this.myTable.Cell(i, 5).Range.Text.Contains("I"))
                {
                    this.myTable.Rows[i].Range.Font.Italic = 1;
                }
            }
            // The flag column can only be deleted after the loop has read it. The title merge over
            // cells 1-4 then needs at least four columns left.
            this.myTable.Columns[5].Delete();
            this.myTable.Cell(1, 1).Merge(this.myTable.Cell(1, 4));
            // The table is fitted to the window width, and only Cell(1,1), the merged title, is
            // styled.
            this.myTable.AutoFitBehavior(Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitWindow);
            this.styleHeadings(true, new int[] { 1, 1, 1, 1 });
        }

        public void typeTwelve(string[] contents)
        {
        }

        /// <summary>
        /// Walks tableData with a counter cycling 1, 2, 3: for ["50","Node","x","40","Case","y"],
        /// columnWidths becomes ["50","40"] and columnHeadings ["Node","Case"]. Both lists are
        /// rebuilt on each call, and an empty tableData gives two empty lists. When the item count
        /// leaves one over after the groups of three, that last item lands only in columnWidths.
        /// </summary>
        private void getColumnsWidthsAndText()
        {
            this.columnWidths = new List<string>();
            this.columnHeadings = new List<string>();
            int num = 1;
            for (int i = 0; i < this.tableData.Count<string>(); i++)
            {
                switch (num)
                {
                    case 1:
                        this.columnWidths.Add(this.tableData[i]);
                        num++;
                        break;

                    case 2:
                        this.columnHeadings.Add(this.tableData[i]);
                        num++;
                        break;

                    case 3:
                        // The third item of each group is dropped and the counter returns to 1.
                        num = 1;
                        break;
                }
            }
        }

        /// <summary>
        /// For each of the first numberOfColumns entries, sets column i+1's width and writes
        /// heading i into row 2. Both lists need at least that many items and the table at least
        /// that many columns, or the index access throws. Width strings are parsed with the current
        /// culture.
        /// </summary>
        private void setColumnWidthsAndText(int numberOfColumns)
        {
            for (int i = 0; i < numberOfColumns; i++)
            {
                this.myTable.Columns[i + 1].Width = float.Parse(this.columnWidths[i]);
                this.myTable.Cell(2, i + 1).Range.Text = this.columnHeadings[i];
            }
        }

        /// <summary>
        /// Narrows column 1 by an amount chosen by reduceColumns: 0 takes 7.5 points, 1 takes 25,
        /// and any other value 12.5. wdAdjustNone leaves the other columns as they are, so the
        /// table gets narrower by the same amount.
        /// </summary>
        private void checkColumnWidths(int reduceColumns)
        {
            float num;
            if (reduceColumns == 0)
            {
                num = this.myTable.Columns[1].Width - 7.5f;
                this.myTable.Columns[1].SetWidth(num, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
            }
            else if (reduceColumns == 1)
            {
                num = this.myTable.Columns[1].Width - 25f;
                this.myTable.Columns[1].SetWidth(num, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
            }
            else
            {
                // Column 2 is set to column 1's reduced width, not its own width minus 12.5: with
                // column 1 at 100, both end at 87.5.
                num = this.myTable.Columns[1].Width - 12.5f;
                this.myTable.Columns[1].SetWidth(num, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
                this.myTable.Columns[2].SetWidth(num, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
            }
        }

        /// <summary>
        /// Only a value of 1 changes anything. Column 1 is not resized, so every pass reads the
        /// same width: with column 1 at 40, columns 2-7 become 27.5 and column 8 becomes 97.5. The
        /// table needs at least eight columns.
        /// </summary>
        private void checkSpecialColumns(int specialColumns)
        {
            if (specialColumns == 1)
            {
                for (int i = 2; i <= 7; i++)
                {
                    float width = this.myTable.Columns[1].Width - 12.5f;
                    this.myTable.Columns[i].SetWidth(width, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
                }
                float lastWidth = this.myTable.Columns[1].Width + 57.5f;
                this.myTable.Columns[8].SetWidth(lastWidth, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
            }
        }

        /// <summary>
        /// Turns each "|" in the stored headings into "\r\n", so "Max|Moment" becomes two lines in
        /// its cell. It changes only the list, so it must run before setColumnWidthsAndText for the
        /// breaks to reach the table.
        /// </summary>
        private void headingParagraphs()
        {
            for (int i = 0; i < this.columnHeadings.Count<string>(); i++)
            {
                if (this.columnHeadings[i].Contains("|"))
                {
                    this.columnHeadings[i] = this.columnHeadings[i].Replace("|", "\r\n");
                }
            }
        }

        /// <summary>
        /// The range runs in document order from the start of the first cell to the end of the
        /// second. A span across rows therefore covers every cell of the rows between, while
        /// {2,1,2,7} styles only row 2. The array needs four entries. Cells are centred vertically
        /// and horizontally, shaded 5% grey, and made bold when bold is set.
        /// </summary>
        private void styleHeadings(bool bold, params int[] startEndCells)
        {
            int start = this.myTable.Cell(startEndCells[0], startEndCells[1]).Range.Start;
            int end = this.myTable.Cell(startEndCells[2], startEndCells[3]).Range.End;
            object rangeStart = start;
            object rangeEnd = end;
            // The range is built on the active document, so the table has to be in that document.
            Microsoft.Office.Interop.Word.Range range = Globals.ThisDocument.Application.ActiveDocument.Range(ref rangeStart, ref rangeEnd);
            range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter;
            range.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter;
            range.Cells.Shading.BackgroundPatternColor = Microsoft.Office.Interop.Word.WdColor.wdColorGray05;
            if (bold)
            {
                range.Font.Bold = 1;
            }
        }

        /// <summary>
        /// Sets single lines on the four outer edges and on all inner vertical and horizontal
        /// borders.
        /// </summary>
        private void applyBorders()
        {
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderTop].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderBottom].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
            this.myTable.Borders[Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal].LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle;
        }

        /// <summary>
        /// Moves the selection start to the end of the table's range and types a space there, so
        /// the text is added after the table.
        /// </summary>
        public void exitTable()
        {
            Selection.@get().Start = this.myTable.Range.End;
            Selection.@get().TypeText(" ");
        }

        /// <summary>
        /// Runs numberHeadingRows + 1 times, each time adding a row before the current row 1, so
        /// the new rows stack at the top: 2 gives three new rows and 0 gives one.
        /// </summary>
        private void addRowsForHeaders(int numberHeadingRows)
        {
            for (int i = 0; i <= numberHeadingRows; i++)
            {
                Microsoft.Office.Interop.Word.Rows rows = this.myTable.Rows;
                // Rows[1] is read again on every pass, so each new row goes above the one added
                // just before it.
                object beforeRow = this.myTable.Rows[1];
                rows.Add(ref beforeRow);
            }
        }
    }
}
