/*
 * Wraps the document-writing calls of Range so callers pass only text. Each method makes a fresh
 * Range and either hands it a named paragraph style with the text, such as "PPTitle" for titleA or
 * "PPCourier" for courierM, or forwards to the Range method of matching name. No state is kept
 * between calls, so the methods can be called in any order. symbolG is the one exception: it goes
 * through Identifier.masterkeySymbol, which looks the code up before printing.
 */
using System;
using Word = Microsoft.Office.Interop.Word;

// This file alows for the print.[] method to stop using the Range keyword

namespace LordaTia
{
    class Print
    {
        public Print(){}

        /// <summary>
        /// WordAction.case5 calls this with text that is already framed by line breaks.
        /// </summary>
        public void fileLocation(string location)
        {
            Range rng = new Range();
            rng.setStyleAndText("PPFileRef", location);
        }

        /// <summary>
        /// windLoading is passed straight on; VScrollPrint sets it from the current section title.
        /// </summary>
        public void calculation(string calculationText, bool windLoading)
        {
            Range rng = new Range();
            rng.print(calculationText, windLoading);
        }

        public void printCalcWiz(string calculationText)
        {
            Range rng = new Range();
            rng.printCalcWiz(calculationText);
        }

        public void masterKeyTable(string tableText, int rows, bool printPicture)
        {
            Range rng = new Range();            
            rng.createMasterKeyTable(tableText, rows, printPicture);
        }

        //Print Heading A
        public void titleA(string titleA)
        {
            Range rng = new Range();
            rng.setStyleAndText("PPTitle", titleA);
        }
        
        //Print Heading B
        public void titleB(string titleB)
        {
            Range rng = new Range();
            rng.setStyleAndText("PPTitle1", titleB);            
        }

        //Print Heading C
        public void headingC(string heading1)
        {            
            Range rng = new Range();
            rng.setStyleAndText("PPHeading1", heading1);
        }

        //Print Superscript
        public void superscriptD(string text)
        {
            Range rng = new Range();
            rng.superscriptD(text);
        }

        //Print Normal Bold
        public void normalBoldE(string text)
        {
            // Uses the PPNormalCentred style with bold, rather than a heading style.
            Range rng = new Range();
            rng.setStyleTextAndBold("PPNormalCentred", text);
        }

        //Print Bold
        public void headingJ(string text)
        {
            Range rng = new Range();
            rng.setStyleAndText("PPHeading2", text);
        }

        //Print Matrices Paragraph
        public void paragraphK(string text)
        {
            Range rng = new Range();
            // Two spaces are put in front of the text before it is set in PPCourier; courierM and
            // case1 use the same style without them.
            rng.setStyleAndText("PPCourier", "  " + text);
        }

        public void randomL(string text)
        {
            Range rng = new Range();
            rng.randomL(text);            
        }

        public void courierM(string text)  
        {
            Range rng = new Range();
            rng.setStyleAndText("PPCourier", text);
        }

        public void wingDingsN(string text)
        {
            Range rng = new Range();
            rng.wingDingsN(text);
        }

        //Print Special Character
        public void symbolG(string symbol)
        {
            // The code goes in without its leading "~", since masterkeySymbol drops the first
            // character of each key before comparing and prints the input unchanged when nothing
            // matches.
            Identifier id = new Identifier(symbol);
            id.masterkeySymbol();
        }

        //Print Subscript
        public void subscriptS(string text)
        {
            Range rng = new Range();
            rng.subscriptS(text);
        }

        //Print Random
        public int randomX(string text, int lineNumber)
        {
            // A line number goes in and a line number comes back; VScrollPrint.caseX hands it to
            // the read loop, which continues after it.
            Range rng = new Range();
            int result = rng.randomX(text, lineNumber);
            return result;
        }

        public void case1(string text)
        {
            Range rng = new Range();
            rng.setStyleAndText("PPCourier", text);   
        }

        public void case9(string text)
        {
            Range rng = new Range();
            // Same style as case1, but bold.
            rng.setStyleTextAndBold("PPCourier", text);
        }

    }
}
