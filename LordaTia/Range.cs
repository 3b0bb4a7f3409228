using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Word = Microsoft.Office.Interop.Word;

namespace LordaTia
{
    /// <summary>
    /// Writes exported calculation text at the cursor and formats it in place: tables, bold
    /// headings, subscripts, superscripts and symbols.
    /// </summary>
    class Range
    {
        private Word.Range myRange;
        /// <summary>
        /// Characters that end a subscript or superscript run. "\r\a" is the end-of-cell mark Word
        /// puts at the end of table cell text.
        /// </summary>
        private String[] endSubscript;

        //CONSTRUCTOR
        public Range()
        {
            this.endSubscript = new String[] {"+", "-", "\\", "/", ",", ".", " ", "(", ")", "=", "^", "•", "\r\a"};
            int selectionStart = Selection.GetSelection().Start;
            // The range starts collapsed at the cursor, so assigning its Text inserts there
            // without replacing anything.
            myRange = Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionStart);
        }

        /// <summary>
        /// tableText is tab-separated with two columns. numberOfRows must be the row count, because
        /// column 2 of rows 1 to numberOfRows becomes one merged cell.
        /// </summary>
        public void createMasterKeyTable(String tableText, int numberOfRows, Boolean printPicture)
        {
            myRange.Text = tableText;
            //converting the above string to an Microsoft Word table
            Word.Table table = myRange.ConvertToTable("\t", Type.Missing, 2);

            // The two columns together are 491.8 points wide.
            table.Columns[1].Width = 245.9F;
            table.Columns[2].Width = 245.9F;

            //merging cells
            table.Cell(1, 2).Merge(table.Cell(numberOfRows, 2));

            if (printPicture)
            {
                // The picture goes into the merged cell, which after the merge is addressed as
                // cell (1, 2).
                table.Cell(1, 2).Range.InlineShapes.AddPicture((Image.filePath("")));
            }

            //moving the range to the end of the table
            Selection.GetSelection().Start = table.Range.End;

            //insert blank line
            Selection.GetSelection().TypeText(" ");
        }

        ///<summary>Uses a Range to search for hashes ('#')
        ///These hashes surround text that will be bolded
        ///After this method is executed, the hashes will be removed</summary>
        private void findHeadings()
        {
            // Text between a pair of '#' is bolded, then every '#' in the range is removed.
            String text = this.myRange.Text;
            String lastText = "";

            try
            {
                int index;
                int endIndex;

                //determines when to stop looping:
                do
                {
                    if (lastText != "")
                    {
                        text = lastText;
                    }

                    index = text.IndexOf("#");

                    //if IndexOf doesnt find #
                    if (index == -1)
                    {
                        break;
                    }

                    lastText = text.Substring(index + 1);
                    text = lastText;
                    endIndex = text.IndexOf("#");
                    text = text.Substring(0, endIndex);

                    //bold everything between the hashes
                    this.findAndBold(text);
                    lastText = lastText.Remove(endIndex, 1);
                } while (lastText.IndexOf("#") != -1);

                //replacing the hash character with nothing
                findAndReplace(Globals.ThisDocument.Application.ActiveDocument, "#", "");

                // Throws if the selection has no table; the catch below logs the error and
                // returns, leaving any remaining '#' in place.
                Selection.GetSelection().Tables[1].Select();

                //moving the selection pointer the end of the current selected item
                Selection.GetSelection().Collapse(Word.WdCollapseDirection.wdCollapseEnd);
            }
            catch (Exception ex)
            {
                Log.write(ex, "Range_findHeadings()");
            }
        }

        ///<summary>Uses range.find to locate a word or words and replaces it with the specified text<summary>
        ///<remarks>Ran in Range.findHeadings()</remarks>
        private void findAndReplace(Word.Document doc, String Findtext, String ReplaceText)
        {
            //Options
            this.myRange.Find.Text = Findtext;
            // Find.Replacement keeps the formatting set by the previous call, such as superscript
            // or subscript. Clearing it keeps this replacement plain.
            this.myRange.Find.Replacement.ClearFormatting();
            this.myRange.Find.Replacement.Text = ReplaceText;
            this.myRange.Find.Forward = true;
            // With wrap on and replace-all, every match in the document is replaced, not only
            // those after the range.
            this.myRange.Find.Wrap = Word.WdFindWrap.wdFindContinue;

            //Execute find and replace:
            this.myRange.Find.Execute(Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Word.WdReplace.wdReplaceAll, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
        }

        //Called in this.findSubscript() and this.findSuperscript()
        private int supSubEndIndex(String text)
        {
            // Returns the length of the run after a marker: the position of the earliest
            // terminator. Example: "yd+2" returns 2, so "yd" is marked. It returns 0 when the text
            // starts with a terminator.
            int index = 0;
            // 50 is a sentinel. A terminator at position 50 or later is ignored, and the length
            // falls back to 1.
            int smallestLength = 50;

            //if no end is found, a length of one is used
            foreach (String endSub in endSubscript)
            {
                if (text.Contains(endSub))
                {
                    index = text.IndexOf(endSub);
                    if (smallestLength > index)
                    {
                        smallestLength = index;
                    }
                }
            }
            if (smallestLength == 50)
            {
                smallestLength = 1;
            }
            return smallestLength;
        }

        /// <summary>
        /// private void findSubscript() uses a Range to search the entire selection 
        /// for underscores ('_')
        /// For each underscore it goes through the array endSubscript 
        /// to determine where the subscript ends
        /// </summary>
        private void findSubscript()
        {
            // Each '_' and the text after it are found by Word's Find. The '_' is dropped and the
            // run is made subscript.
            String text = this.myRange.Text;

            try
            {
                while (text.IndexOf("_") != -1)
                {
                    int index = text.IndexOf("_");
                    // Cutting the text past each underscore makes the loop move forward and end.
                    text = text.Substring(index + 1);
                    
                    if (!text.StartsWith("("))
                    {
                        String textToHighlight = text.Substring(0, supSubEndIndex(text));
                        this.subscript("_" + textToHighlight, textToHighlight);
                    }
                    else if (text.StartsWith("("))
                    {
                        int closingBracketIndex = text.IndexOf(")");
                        // "_(ab)" marks "ab" and removes the brackets. With no ')' the Substring
                        // throws, and the rest of the text is left unformatted.
                        String textToHighlight = text.Substring(1, closingBracketIndex - 1);
                        subscript("_(" + textToHighlight + ")", textToHighlight);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.write(ex, "Range_findSubscript()");
            }
        }

        /// <summary>
        /// uses a Range to search the entire selection 
        /// for carets ('^')
        /// For each caret it goes through the array endSubscript 
        /// to determine where the superscript ends
        /// </summary>
        private void findSuperscript()
        {
            // Same scan as findSubscript, for '^'.
            String text = this.myRange.Text;

            try
            {
                while (text.IndexOf("^") != -1)
                {
                    int index = text.IndexOf("^");
                    text = text.Substring(index + 1);

                    if (!text.StartsWith("("))
                    {
                        String textToHighlight = text.Substring(0, supSubEndIndex(text));
                        // In Word's Find syntax '^' starts a special code, so "^^" is needed to
                        // match a literal caret.
                        this.superscript("^^" + textToHighlight, textToHighlight);
                    }
                    else if (text.StartsWith("("))
                    {
                        int closingBracketIndex = text.IndexOf(")");
                        String textToHighlight = text.Substring(1, closingBracketIndex - 1);
                        superscript("^^(" + textToHighlight + ")", textToHighlight);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.write(ex, "Range_findSuperScript()");
            }
        }


        ///<summary>Uses range.find to locate a word or words and replaces it with the specified text<summary>
        ///<remarks>Ran in Range.findSuperscript()</remarks>
        private void superscript(String Findtext, String ReplaceText)
        {
            //Options
            this.myRange.Find.Text = Findtext;
            this.myRange.Find.Replacement.ClearFormatting();
            this.myRange.Find.Replacement.Text = ReplaceText;
            this.myRange.Find.Replacement.Font.Superscript = 1;
            this.myRange.Find.Forward = true;
            this.myRange.Find.Wrap = Word.WdFindWrap.wdFindContinue;

            //Execute find and replace:
            this.myRange.Find.Execute(Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Word.WdReplace.wdReplaceAll, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
        }

        ///<summary>Uses range.find to locate a word or words and replaces it with the specified text<summary>
        ///<remarks>Ran in Range.findSubscript()</remarks>
        private void subscript(String Findtext, String ReplaceText)
        {
            //Options
            this.myRange.Find.Text = Findtext;
            this.myRange.Find.Replacement.ClearFormatting();
            this.myRange.Find.Replacement.Text = ReplaceText;
            this.myRange.Find.Replacement.Font.Subscript = 1;
            this.myRange.Find.Forward = true;
            this.myRange.Find.Wrap = Word.WdFindWrap.wdFindContinue;

            //Execute find and replace:
            this.myRange.Find.Execute(Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Word.WdReplace.wdReplaceAll, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
        }

        ///<summary>Uses range.find to locate a word or words and replaces it with the specified text<summary>
        ///<remarks>Ran in Range.calcWizSubscript()</remarks>
        private void cwSubscript(String Findtext, String ReplaceText)
        {
            //Options
            this.myRange.Find.Text = Findtext;
            this.myRange.Find.Replacement.ClearFormatting();
            this.myRange.Find.Replacement.Text = ReplaceText;
            // Same as subscript(), except that wdReplaceOne below changes only the first match
            // instead of all of them.
            this.myRange.Find.Replacement.Font.Subscript = 1;
            this.myRange.Find.Forward = true;
            this.myRange.Find.Wrap = Word.WdFindWrap.wdFindContinue;

            //Execute find and replace:
            this.myRange.Find.Execute(Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                    Word.WdReplace.wdReplaceOne, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
        }

        ///<summary>Searches selection for subscript(s) (underscore)</summary>
        private void calcWizSubscript()
        {
            String text = this.myRange.Text;

            try
            {
                while (text.IndexOf("_") != -1)
                {
                    int index = text.IndexOf("_");
                    text = text.Substring(index + 1);

                    List<int> indexesList = new List<int>();
                    // This terminator set differs from endSubscript: it includes a tab, but not
                    // '(', '.', '\\' or '='.
                    String[] splitChars = {"•", ")", "=", "-", " ", ",", "+", "\t", "\r\a", "^", "/"};

                    foreach (String endSub in splitChars)
                    {
                        if (text.IndexOf(endSub) > -1)
                        {
                            indexesList.Add(text.IndexOf(endSub));
                        }
                    }
                    // Min throws on an empty list. An underscore with no terminator after it
                    // therefore ends the loop through the catch.
                    int endSubIndex = indexesList.Min();
                    String textToHighlight = text.Substring(0, endSubIndex);

                    cwSubscript("_" + textToHighlight, textToHighlight);
                }
            }
            catch (Exception ex)
            {
                Log.write(ex, "Range_calcWizSubscript");
            }
        }

        /// <summary>
        /// Converts the text of the range to a table
        /// </summary>
        /// <param name="windLoading">If windLoading true then it converts the text to a two column table
        /// if windLoading false it converts the text to a four column table</param>
        private void convertTextToTable(Boolean windLoading)
        {
            try
            {
                Word.Table table;

                // Two columns totalling 491.81 points, close to the 491.8 used in
                // createMasterKeyTable. The autofit set here is overridden by the fixed widths
                // below.
                if (windLoading)
                {
                    //converting the above string to an Microsoft Word table
                    table = myRange.ConvertToTable("\t", Type.Missing, 2, Missing.Value, Missing.Value,
                                                 Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                                 Missing.Value, Missing.Value, Word.WdAutoFitBehavior.wdAutoFitWindow,
                                                 Missing.Value);


                    table.Columns[1].SetWidth(148.818F, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
                    table.Columns[2].SetWidth(342.992F, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone);
                    Table.cleanUp(table);
                }
                else
                {
                    //converting the above string to an Microsoft Word table
                    table = myRange.ConvertToTable("\t", Type.Missing, 4, Missing.Value, Missing.Value,
                                                 Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                                 Missing.Value, Missing.Value, Missing.Value,
                                                 Missing.Value);

                    // Four columns totalling 493.227 points.
                    table.Columns[1].SetWidth(141.732F, Word.WdRulerStyle.wdAdjustNone);
                    table.Columns[2].SetWidth(212.598F, Word.WdRulerStyle.wdAdjustNone);
                    table.Columns[3].SetWidth(70.866F, Word.WdRulerStyle.wdAdjustNone);
                    table.Columns[4].SetWidth(68.031F, Word.WdRulerStyle.wdAdjustNone);


                    // Alignment is applied through the selection, so the selection is left on
                    // column 3.
                    table.Columns[4].Select();
                    Selection.GetSelection().ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight;
                    table.Columns[3].Select();
                    Selection.GetSelection().ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight;
                    Table.cleanUp(table);
                }
            }
            catch (Exception ex)
            {
                Log.write(ex, "Range_convertTextToTable()");
            }
        }

        ///<summary>Uses range.find to locate a word or words and make them bold<summary>
        ///<remarks>Ran in Range.findHeadings()</remarks>
        private void findAndBold(String textToFind)
        {
            // On a match, Execute moves the range onto the found text, so the bold applies to that
            // text.
            this.myRange.Find.Text = textToFind;

            //Execute find and replace:
            this.myRange.Find.Execute(Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                      Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                      Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);

            //Changing font to bold
            this.myRange.Font.Bold = 1;

            //collapsing the range to its end
            this.myRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd);
        }


        public void setStyleAndText(String style, String text)
        {
            // The text takes the style, and the cursor moves past it.
            myRange.Text = text;
            myRange.Style = style;
            Selection.GetSelection().Start = myRange.End;
        }

        public void setStyleTextAndBold(String style, String text)
        {
            setStyleAndText(style, text);
            myRange.Font.Bold = 1;
            // Bold is turned off at the cursor so that later typing is normal text.
            Selection.GetSelection().Font.Bold = 0;
        }

        public void wingDingsN(String text)
        {
            String font = Selection.GetSelection().Font.Name;
            myRange.Text = text;
            myRange.Font.Name = "Wingdings";
            Selection.GetSelection().Start = myRange.End;
            Selection.GetSelection().Font.Name = font;
        }

        public void print(String calculationText, Boolean windLoading)
        {
            // The calculation becomes a table, '_' and '^' runs become subscripts and superscripts,
            // and the text between '#' pairs is made bold; the cursor ends after the table.
            myRange.Text = calculationText;
            convertTextToTable(windLoading);
            findSubscript();
            findSuperscript();
            findHeadings();
        }

        public void printCalcWiz(String calculationText)
        {
            // The calculation wizard's rows are printed in four columns; no text prints nothing.
            if (calculationText == "")
            {
                return;
            }
            myRange.Text = calculationText;
            convertTextToTable(false);
            calcWizSubscript();
            findHeadings();
        }

        /// <summary>
        /// Inserts the text at the selection as a superscript
        /// </summary>
        /// <param name="text">the text to insert</param>
        public void superscriptD(String text)
        {
            int selectionStart = Selection.GetSelection().Start;
            int selectionEnd = selectionStart + text.Length;
            this.myRange = Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionStart);

            // InsertAfter on the collapsed range extends it over the new text, so myRange.End
            // equals selectionEnd.
            myRange.InsertAfter(text);
            Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionEnd).Font.Superscript = 1;

            Selection.GetSelection().Start = myRange.End;
            // Superscript is turned off at the cursor so that later typing is normal text.
            Selection.GetSelection().Font.Superscript = 0;
        }


        /// <summary>
        /// Writes the text following the "4200" prefix, preceded by a tab
        /// </summary>
        /// <param name="text">the line to write</param>
        public void randomL(String text)
        {
            // Throws if text is shorter than 4 characters. Example: "4200abc" writes "\tabc".
            if(text.Substring(0,4) == "4200")
            {
                this.myRange.Text = "\t" + text.Substring(4);
                Selection.GetSelection().Start = myRange.End;
            }
        }

        /// <summary>
        /// Inserts the text at the selection as a subscript
        /// </summary>
        /// <param name="text">the text to insert</param>
        public void subscriptS(String text)
        {
            int selectionStart = Selection.GetSelection().Start;
            int selectionEnd = selectionStart + text.Length;
            this.myRange = Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionStart);

            // Same steps as superscriptD: the inserted text is made subscript, and subscript is
            // then turned off at the cursor.
            myRange.InsertAfter(text);
            Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionEnd).Font.Subscript = 1;

            Selection.GetSelection().Start = myRange.End;
            Selection.GetSelection().Font.Subscript = 0;
        }

        /// <summary>
        /// Writes the text following the "6900" prefix three times and formats its subscripts and superscripts
        /// </summary>
        /// <param name="text">the line to write</param>
        /// <param name="lineNumber">starting line number of the current formula</param>
        public int randomX(String text, int lineNumber)
        {
            if (text.Substring(0, 4) == "6900")
            {
                // Example: "6900x_1" writes "x_1 x_1 x_1 ".
                text = text.Substring(4) + " ";
                this.myRange.Text = text + text + text;

                //replacing '_' and '^^' markers with subscripts and superscripts
                findSubscript();
                // Subscripts go first. '^' is in endSubscript, so a subscript stops where a
                // superscript starts.
                findSuperscript();

                Selection.GetSelection().Start = myRange.End;
                // The caller's line counter moves forward by two only when the prefix matches.
                return lineNumber + 2;
            }
            return lineNumber;
                
        }

        /// <summary>
        /// Adds a symbol at the selection in the Symbol font
        /// </summary>
        /// <param name="symbol">the masterkey symbol</param>
        public void masterkeySymbolG(String symbol)
        {
            int selectionStart = Selection.GetSelection().Start;
            int selectionEnd = selectionStart + symbol.Length;

            this.myRange = Globals.ThisDocument.Application.ActiveDocument.Range(selectionStart, selectionStart);
            myRange.Text = symbol;
            myRange.Font.Name = "Symbol";
            // The cursor goes past the inserted symbol by its length in characters.
            Selection.GetSelection().Start = selectionEnd;
        }


    }
}
