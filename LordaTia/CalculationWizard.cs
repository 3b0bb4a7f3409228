using System;
using System.Collections.Generic;

namespace LordaTia
{
    /// <summary>
    /// Deals with the calculation wizard files.
    /// </summary>
    class CalculationWizard
    {
        private const int SUB_HEAD_1 = 1;
        private const int SUB_HEAD_2 = 2;
        private Print printText;
        private List<string> lines;
        private int tab;
        private string text;
        private string line;
        private string[] fileContents;
        private bool subHeading1;
        private bool subHeading2;

        /// <summary>
        /// Constructor that initializes the printText variable and the lines list.
        /// </summary>
        public CalculationWizard()
        {
            this.printText = new Print();
            this.lines = new List<string>();
        }

        /// <summary>
        /// Method that sets the wizard file up in a correct calculation heading format, for printing.
        /// </summary>
        public void main()
        {
            try
            {
                // Word stays hidden until all printing is done.
                Selection.wordVisible(false);// stops word doc flicking from screen
                ReadWrite rW = new ReadWrite();
                this.fileContents = rW.fromFile("WExport.txt");
                Identifier id = new Identifier(fileContents);
                this.fileContents = id.replaceLines();

                //first two lines not needed
                int x = 2;
                //main loop
                while (x < fileContents.Length)
                {
                    if (this.fileContents[x] == "Sub-Heading")
                    {
                        setFlagAndPrintCalculations(SUB_HEAD_1);
                    }
                    else if (this.fileContents[x] == "Sub-Heading (Reset)")
                    {
                        setFlagAndPrintCalculations(SUB_HEAD_2);
                    }
                    else
                    {
                        if (this.subHeading1 || this.subHeading2)
                        {
                            x = printHeading(x);
                        }
                        else
                        {
                            //intialise
                            this.resetValues();

                            x = calculationLine(x);
                        }
                    }
                    x++;
                }
                // Prints the rows left after the last heading, which no heading flushed.
                this.printText.printCalcWiz(assembleCalculation());
                Selection.wordVisible(true);// allows word doc/app to be seen
            }
            catch (Exception e)
            {
                // Word is shown again on failure too, so it is never left hidden.
                Selection.wordVisible(true);// allows word doc/app to be seen
                Log.write(e, "CalculationWizard_main()");
            }
        }

        /// <summary>
        /// Sets a flag variable indicating whether it's a heading line and prints the assembled calculation.
        /// </summary>
        /// <param name="headingType">Determines what type of heading it is.</param>
        private void setFlagAndPrintCalculations(int headingType)
        {
            // Flushes the rows gathered so far, before the flag is set, so they print above the
            // coming heading and are not printed again.
            if (assembleCalculation() != "")
            {
                this.printText.printCalcWiz(assembleCalculation());
                this.lines = new List<string>();
            }

            // Only one flag is acted on: printHeading checks subHeading1 first and clears only the
            // flag it used.
            switch(headingType)
            {
                case SUB_HEAD_1:
                    this.subHeading1 = true;
                    break;
                case SUB_HEAD_2:
                    this.subHeading2 = true;
                    break;
            }
        }

        /// <summary>
        /// Prints the heading of the calculation.
        /// </summary>
        /// <param name="i">The current line being processed.</param>
        /// <returns>Next line in the file.</returns>
        private int printHeading(int i)
        {
            if (this.subHeading1)
            {
                this.printText.headingJ(fileContents[i] + Environment.NewLine);
                this.subHeading1 = false;
            }
            else
            {
                this.printText.headingC(fileContents[i] + Environment.NewLine);
                this.subHeading2 = false;
            }
            // Returns i + 5 so that, after the x++ in main, the heading line and the five lines
            // after it are all passed over.
            return i + 5;
        }

        /// <summary>
        /// Ensures that the flags and line variable are reset.
        /// </summary>
        private void resetValues()
        {
            this.subHeading1 = false;
            this.subHeading2 = false;
            line = "";
        }

        /// <summary>
        /// Has the task of processing a line of the calculation.
        /// </summary>
        /// <param name="i">Current line being processed.</param>
        /// <returns>Returns the next line to be processed.</returns>
        private int calculationLine(int i)
        {
            int tempI = i;
            // Reads seven consecutive lines, i to i + 6, as one record; tab runs 1 to 7 and is
            // reset to 0 afterwards. The file must hold all seven lines, or the index error ends
            // main through its catch and the final print is skipped.
            while (tempI <= i + 6)
            {
                this.tab += 1;
                this.text = fileContents[tempI];

                // Blank cells still advance tab, so every cell keeps its column position.
                if (text != "")
                {
                    if (!lineHasMultiple(text))
                    {
                        assembleLine();
                    }
                }
                tempI++;
            }
            this.tab = 0;
            // Only rows that produced some text are added, so a record whose cells were all blank
            // or multipliers adds no empty line.
            if (line != "")
            {
                this.newLine();
            }

            // Returns the record's last line; the x++ in main then moves to i + 7, the start of
            // the next record.
            return i + 6;
        }

        /// <summary>
        /// Checks whether a single calculation line has a multiple or not.
        /// </summary>
        /// <param name="line">The current line being processed.</param>
        /// <returns>True or false.</returns>
        private bool lineHasMultiple(string line)
        {
            // Only exact multiplier values or a "######" cell are skipped; "10000" is kept.
            if (line == "1000" || line == "1000000" || line == "100000000" || line.Contains("######"))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Adds a new line to the lines list.
        /// </summary>
        private void newLine()
        {
            this.line += Environment.NewLine;
            this.lines.Add(line);
        }

        /// <summary>
        /// Assembles the calculation into a single string.
        /// </summary>
        private void assembleLine()
        {
            removeIdentifiers();

            // Only cells 1 to 5 are kept; cells 6 and 7 fall through. For cells A, B, C, D, E the
            // row becomes "A\tB\tC D \tE".
            switch (this.tab)
            {
                case 1:
                    this.line = this.line + text + "\t";
                    break;
                case 2:
                    this.line = this.line + text + "\t";
                    break;
                case 3:
                    this.line = this.line + text + " ";
                    break;
                case 4:
                    this.line = this.line + text + " ";
                    break;
                case 5:
                    this.line = this.line + "\t" + text;
                    break;
            }
        }

        /// <summary>
        /// Removes the identifiers from the calculation that are used by other programs.
        /// </summary>
        private void removeIdentifiers()
        {
            // Safe only because callers skip empty text; Substring(0, 1) throws on an empty
            // string.
            string tempText = text.Substring(0, 1);
            if (tempText == "=" || tempText == "-")
            {
                text = text.Substring(1);
            }
        }

        /// <summary>
        /// Returns the calculation lines as a string.
        /// </summary>
        /// <returns>A single string representing the entire calculation.</returns>
        private string assembleCalculation()
        {
            string temp = "";
            foreach (string x in lines)
            {
                temp = temp + x;
            }
            // These characters are stripped from the joined text after the rows are assembled, so
            // they never reach Word.
            temp = temp.Replace(">", "");
            temp = temp.Replace("»", "");
            temp = temp.Replace("'", "");
            return temp;
        }
    }
}
