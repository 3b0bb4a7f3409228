/*
 * Turns a list of coded lines into Word content, one line at a time, dispatching on the first
 * character of each line. Lines for titles, headings and other blocks first flush the pending
 * calculation text and then print through Print. Digit, "D" and "G" lines instead build up the
 * calculationText buffer, whose line breaks and tabs depend on the previous line's code, kept in
 * previousPass. Table, "T" and "X" lines can consume further lines and hand back the index to
 * continue from. Word is hidden during the pass, and the buffer is flushed once more at the end.
 */
using Word = Microsoft.Office.Interop.Word;
using Forms = System.Windows.Forms;
using System;
using System.Linq;

namespace LordaTia
{
    partial class VScrollPrint
    {
        private Image image;
        private Print print;
        private string line;
        /// <summary>
        /// Holds the first character of the last handled line; newLine and carriageReturn read it
        /// to decide on line breaks. Lines that main skips do not change it.
        /// </summary>
        private string previousPass;
        private string formattedText;
        /// <summary>
        /// Holds a calculation block as it is built. Digit, D and G lines append to it, and
        /// resetCalculation prints it and clears it.
        /// </summary>
        private string calculationText;
        private string[] contents;
        /// <summary>
        /// Set from each A title by checkIfWindLoading and kept until the next A line.
        /// </summary>
        private bool windLoading;

        public VScrollPrint ()
        {
            image = new Image();
            print = new Print();
            ReadWrite read = new ReadWrite();
            // Reads its own lines from WExport.txt; caseZ relies on this constructor to start a
            // fresh pass.
            contents = read.fromFile("WExport.txt");
            calculationText = previousPass = line = formattedText = "";
        }

        public VScrollPrint (string[] contents)
        {
            image = new Image();
            print = new Print();
            this.contents = contents;
            calculationText = previousPass = line = formattedText = "";
        }

        public void main()
        {
            // The progress total is the number of lines, and update receives the current index.
            Progress p = new Progress(contents.Length);
            try
            {
                p.Show();
                p.TopMost = true;
               
                Selection.wordVisible(false);
                // Symbol codes are replaced across all lines before dispatch, so caseG and case9
                // see text that is already converted.
                Identifier identifier = new Identifier(contents);
                contents = identifier.replaceLines();
                int count = 0;
                // Starts at 1, so the first line is never processed. When WordAction case 14 calls
                // this, that first line holds the action code.
                for (int index = 1; index < contents.Length; index++)
                {
                    line = contents[index];

                    // The two fixed marker lines and blank or space-only lines are skipped before
                    // Substring(0, 1), which would throw on an empty string. Skipped lines do not
                    // update previousPass or the progress.
                    if (line == "Q12583104" || line == "Q 0" || line.Trim() == "")
                    {
                        continue;
                    }
                    // formattedText is computed for every line, although only the block cases use
                    // it.
                    formattedText = formatText(line);
                    string character = line.Substring(0, 1);
                    switch (character)
                    {
                        case "A":
                            caseA();
                            break;
                        case "B":
                            caseB();
                            break;
                        case "C":
                            caseC();
                            break;
                        case "D":
                            caseD();
                            break;
                        case "E":
                            caseE();
                            break;
                        case "F":
                        case "G":
                            caseG();
                            break;
                        case "H":
                        case "I":
                        case "J":
                            caseJ();
                            break;
                        case "K":
                            caseK();
                            break;
                        case "L":
                            caseL();
                            break;
                        case "M":
                            caseM();
                            break;
                        case "N":
                            caseN();
                            break;
                        case "Q":
                            // Three lines in the file
                            // First contains the number of rows
                            // Second contains the number of columns
                            // Third contains the text
                            index = caseQ(index, p);
                            break;
                        case "S":
                            caseS();
                            break;
                        case "T":
                            index = caseT(index);
                            break;
                        case "X":
                            index = caseX(index);
                            break;
                        case "W":
                            caseW();
                            break;
                        case "Z":
                            caseZ();
                            break;
                        // All nine digits reach case9, which acts on 1 to 5, 8 and 9 and leaves
                        // the buffer unchanged for 6 and 7.
                        case "1":
                            case9();
                            break;
                        case "2":
                            case9();
                            break;
                        case "3":
                            case9();
                            break;
                        case "4":
                            case9();
                            break;
                        case "5":
                            case9();
                            break;
                        case "6":
                            case9();
                            break;
                        case "7":
                            case9();
                            break;
                        case "8":
                            case9();
                            break;
                        case "9":
                            case9();
                            break;
                    }
                    // Recorded after the handler runs, so each handler sees the code of the line
                    // before its own.
                    previousPass = character;
                    p.update(index);
                }
                // Flushes a calculation that is still open at the end of the file.
                resetCalculation();                
                Selection.wordVisible(true); 
                p.Close();
            }
            catch (Exception e)
            {
                // On error, Word is shown again and the progress window closed; any unflushed
                // calculation text is not printed.
                Selection.wordVisible(true);
                p.Close();
                Log.write(e, "VScrollPrint_main()");
            }
        }

        private string formatText(string  line)
        {
            //the \r makes it print on a new line
            if (line.Length > 0)
            {
                // Drops the one-letter code and ends the text with CRLF, so "BLoads" becomes
                // "Loads\r\n".
                return line.Substring(1) + "\r\n";
            }
            else
            {
                return "\r\n";
            }
        }
        
        // A - Title
        private void caseA()
        {
            // Reset Calculation text
            resetCalculation();

            // Uses the raw line upper-cased with Environment.NewLine rather than formattedText,
            // and this upper-cased title is what checkIfWindLoading tests.
            string title = line.Substring(1).ToUpper() + Environment.NewLine;
            print.titleA(title);

            // Runs after resetCalculation, so the previous section's calculation is flushed under
            // the old windLoading value before the new title sets it.
            checkIfWindLoading(title);
        }
        private void checkIfWindLoading(string text)
        {
            // ToLower makes the test case-insensitive. Any title containing the phrase turns the
            // flag on, and every other A title turns it off.
            if (text.ToLower().Contains("wind loading to bs 6399 - part 2"))
            {
                windLoading = true;
            }
            else
            {
                windLoading = false;
            }
        }

        //B - Title 1
        private void caseB()
        {
            // Reset Calculation text            
            resetCalculation();
            print.titleB(formattedText);
        }

        //C - Heading
        private void caseC()
        {
            // Reset Calculation text
            resetCalculation();
            print.headingC(formattedText);
        }

        //D - Superscript
        private void caseD()
        {
            // The text after the code becomes "^text " in the buffer. When the buffer ends with a
            // tab, the insert goes before that tab, so "x\t" plus "D2" gives "x^2 \t" and the tab
            // stays last.
            line = "^" + line.Substring(1) + " ";
            if (calculationText.EndsWith("\t"))
            {
                calculationText = calculationText.Substring(0, calculationText.Length-1);
                calculationText = calculationText + line + "\t";
            }
            else
            {
                calculationText = calculationText + line;
            }
        }

        //E - Bold
        private void caseE()
        {
            // Reset Calculation text
            resetCalculation();
            print.normalBoldE(formattedText);
        }

        // F - Masterkey Symbols
        // G - Symbols
        private void caseG()
        {
            // Puts the "~" back so that getSymbol's exact match works: "GAlpha" looks up "~Alpha"
            // and appends α, while an unknown code appends nothing. The tab handling is the same
            // as in caseD.
            line = "~" + line.Substring(1);
            Identifier id = new Identifier(line);
            if (calculationText.EndsWith("\t"))
            {
                calculationText = calculationText.Substring(0, calculationText.Length - 1);
                calculationText = calculationText + id.getSymbol() + "\t";
            }
            else
            {
                calculationText = calculationText + id.getSymbol();
            }
        }

        //H - Highlight/Comment
        //I - Normal 
        //J - Normal Bold Centered - Using Heading2 not Bold
        private void caseJ()
        {
            // Reset Calculation text
            resetCalculation();
            print.headingJ(formattedText);
        }

        //K - Courier - Matrices
        private void caseK()
        {
            // Reset Calculation text
            resetCalculation();
            print.paragraphK(formattedText);
        }

        //L - WingDings - Security
        private void caseL()
        {
            // Reset Calculation text
            resetCalculation();
            print.randomL(formattedText);
        }

        //M - Courier
        private void caseM()
        {
            //reset calculation text
            resetCalculation();
            print.courierM(formattedText);
        }

        //N - WingDings 
        private void caseN()
        {
            //reset calculation text
            resetCalculation();
            print.wingDingsN(formattedText);
        }
        
        //Q -Table
        private int caseQ(int lineNumber, Progress progress)
        {
            // Table reads the row, column and text lines from contents starting at this index, and
            // its return value becomes main's loop index.
            Table table = new Table(contents, lineNumber);
            return table.main(progress);
        }

        //S-Subscript
        private void caseS()
        {
            // Reset Calculation text
            resetCalculation();
            print.subscriptS(formattedText);
        }

        //W - Add image with line as image path
        private void caseW()
        {
            // Does not flush calculationText; the pending calculation is printed at the next
            // flush.
            image.addImages(line.Substring(1));
        }

        //X - Random
        private int caseX(int lineNumber)
        {
            //Reset Calculation text
            resetCalculation();
            string text = line.Substring(1);
            // resetCalculation ran first, so any calculation is printed before the X content.
            int newIndex = print.randomX(text, lineNumber);
            return newIndex;
        }

        // Z - New column
        private void caseZ()
        {
            // Adds a paragraph, then a VScrollPrint built with the default constructor reads
            // WExport.txt again and runs a full pass with its own empty buffer. This instance's
            // buffer and windLoading are not shared with it.
            Selection.get().TypeParagraph();
            VScrollPrint vs = new VScrollPrint();
            vs.main();
        }
        
        private void case9()
        {
            // Codes 1 to 4 set the tab depth. A line break is added when stepping back to a
            // shallower level, then enough tabs to reach the level on the current buffer line.
            if (line.StartsWith("1") || line.StartsWith("2") ||
                line.StartsWith("3") || line.StartsWith("4"))
            {
                int tabIndex;
                // The first character here is a digit from 1 to 4, so TryParse always succeeds.
                int.TryParse(line.Substring(0, 1), out tabIndex);
                calculationText = calculationText + newLine(tabIndex);
                calculationText = calculationText + tab(tabIndex) + line.Substring (1);
               
            }
            else if (line.StartsWith("5") )
            {
                // Code 5 starts a new line, unless one is already open or the previous line was a
                // C or J heading, and indents the text by two spaces.
                calculationText = calculationText + carriageReturn() + "  " + line.Substring (1);
            }
            else if (line.StartsWith("8"))
            {
                // Code 8 appends the trimmed text directly, with no separator.
                calculationText = calculationText + line.Substring(1).Trim();
            }
            else if (line.StartsWith("9"))
            {
                //This is needed to bring back the \t in front of "=". for caseD it's a bit trickier
                if (calculationText.Length >= 2)
                {                   
                    // Code 9 overwrites the last two characters of the buffer and ends with a tab:
                    // "L\t\t" plus "9= 4" gives "L= 4\t".
                    calculationText = calculationText.Substring(0, calculationText.Length - 2) + line.Substring(1) + "\t";                    
                }
                else //This else statement is to avoid crashes because string index is outside the bounds of the array
                {
                    calculationText = calculationText + line.Substring(1) + "\t";
                }
            }
        }

        private string newLine(int tabIndex)
        {
            int previous;
            int.TryParse(previousPass, out previous);
            // A non-numeric previousPass parses to 0, so no break follows a letter line. A
            // previousPass of "3" with level 1 gives a break, level 3 after 3 does not, and
            // previous codes of 5 and up never trigger one.
            if (previous < 5 && tabIndex < previous)
            {
                return "\r\n";
            }
            return "";
        }

        private string tab(int requiredTabs)
        {
            // Get the last line of the calculationText
            int index = calculationText.LastIndexOf("\r\n");
            // The text after the last CRLF is counted, or the whole buffer when there is none; the
            // CRLF characters themselves count no tabs.
            if (index == -1)
            {
                index = 0;
            }
            // Check for an empty calculationText at start of calculation, causing the ending value to be wrong
            string previousLine = calculationText.EndsWith("\r\n") ? "" : calculationText.Substring(index, calculationText.Length - index);

            int currentTabs = 0;
            foreach (char character in previousLine)
            {
                if (character == '\t')
                    currentTabs++;
            }
            string tabs = "";
            int extraTabs = requiredTabs - currentTabs;
            // Adds requiredTabs - currentTabs - 1 tabs: level 3 on a line with no tabs gives two,
            // and a line already at or past the level gets none.
            for (int i = 1; i < extraTabs; i++)
                tabs = tabs + "\t";

            return tabs;
        }

        private void resetCalculation()
        {
            // Does nothing on an empty buffer, so the block cases can call it freely. In wind
            // loading sections, tabs just before a line break are removed, double first then
            // single, so "a\t\t\r\n" and "a\t\r\n" both become "a\r\n".
            if(!string.IsNullOrEmpty(calculationText))
            {
                if (windLoading)
                {
                    calculationText = calculationText.Replace("\t\t\r\n", "\r\n");
                    calculationText = calculationText.Replace("\t\r\n", "\r\n");
                }
                print.calculation(calculationText, windLoading);
                calculationText = "";
            }
        }

        private string carriageReturn()
        {
            // C and J lines flush the buffer before printing, so after them the buffer is empty
            // and no leading break is needed.
            if (calculationText.EndsWith("\r\n") || previousPass == "C" || previousPass == "J")
            {
                return "";
            }else
                return "\r\n";
        }

    }
}
