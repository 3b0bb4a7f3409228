using System;
using System.Linq;
using System.Windows.Forms;
using Word = Microsoft.Office.Interop.Word;


namespace LordaTia
{
    /// <summary>
    /// Reads the exported data files and appends to the error log in the shared application data
    /// folder.
    /// </summary>
    class ReadWrite
    {
        //C:\ProgramData
        public static String PROG_DATA = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

        /// <summary>
        /// Reads all lines of a text file in the RenleDor data folder
        /// </summary>
        /// <param name="fileName">Name of the text file to import</param>
        /// <Sucess>Creates a string[] all the data in the file</Sucess>
        public String[] fromFile(String fileName)
        {
            String filePath = System.IO.Path.Combine(ReadWrite.PROG_DATA, @"RenleDor\" + fileName);
            // Encoding.Default is the system ANSI code page, which the '®' marker test below
            // depends on.
            String[] farPointData = System.IO.File.ReadAllLines(filePath, System.Text.Encoding.Default);

            //Checks to see if Fixed or non-fixed project renledor was used
            if (farPointData.Any(s => s.Contains("O Released   ® Fixed")))
            {
                // Only ever set to true here. The flag stays true for later files that lack the
                // marker.
                Identifier.keepSymbol = true;
            }

            return farPointData;
        }




        public void toLog(String error)
        {
            // AppendText creates the file if it is missing. No newline is added, so the caller
            // supplies separators.
            String filePath = System.IO.Path.Combine(ReadWrite.PROG_DATA, @"RenleDor\PowerPad Error Log.txt");
            using (System.IO.StreamWriter file = System.IO.File.AppendText(filePath))
            {
                file.Write(error);
            }
        }
    }
}
