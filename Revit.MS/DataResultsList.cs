/*
 * Reads the rows of a "*RESULTS" section into AnalysisResults objects. Only the revised reading
 * does any work: the original reader accepts every row and stores nothing, so OrigMSList stays
 * empty for this section and no diff is defined.
 */
using System;
using System.Collections;

namespace Revit.MS
{
    /// <summary>
    /// Data list class for analysis results
    /// </summary>
    public class DataResultsList : MSDataBase
    {
        #region Constructor

        public DataResultsList()
        {
            // Header matched at the start of a trimmed line by the base scanner.
            m_cmdName = "*RESULTS";
        }

        #endregion

        #region Reading RESULTS of NorbeviaMemberProperty Cmd

        /// <summary>
        /// Ignores the row, so ReadOriginalMSCmd returns an empty table for this section.
        /// </summary>
        protected override bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            return true;
        }

        /// <summary>
        /// Separates the data from Norbevia cmd format into analysis results and adds it to List.
        /// </summary>
        protected override bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            // Divides row into attributs split by the comma
            string sSplit = ",";
            // A row needs 22 fields, 0 to 21: the member number, nineteen double values, the stud
            // count and the stud type text. A row with fewer fields throws
            // IndexOutOfRangeException.
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            AnalysisResults analyResults = new AnalysisResults();

            analyResults.IMem = Int32.Parse(iAttrArr[0].Trim());

            analyResults.Fvx1 = Double.Parse(iAttrArr[1].Trim());
            analyResults.Fvx2 = Double.Parse(iAttrArr[2].Trim());
            analyResults.Fvy1 = Double.Parse(iAttrArr[3].Trim());
            analyResults.Fvy2 = Double.Parse(iAttrArr[4].Trim());
            analyResults.MxMax1 = Double.Parse(iAttrArr[5].Trim());
            analyResults.MxMax2 = Double.Parse(iAttrArr[6].Trim());
            analyResults.MxMaxInt = Double.Parse(iAttrArr[7].Trim());
            analyResults.MxMin1 = Double.Parse(iAttrArr[8].Trim());
            analyResults.MxMin2 = Double.Parse(iAttrArr[9].Trim());
            analyResults.MyMax1 = Double.Parse(iAttrArr[10].Trim());
            analyResults.MyMax2 = Double.Parse(iAttrArr[11].Trim());
            analyResults.MyMaxInt = Double.Parse(iAttrArr[12].Trim());
            analyResults.MyMin1 = Double.Parse(iAttrArr[13].Trim());
            analyResults.MyMin2 = Double.Parse(iAttrArr[14].Trim());
            analyResults.AxialComp = Double.Parse(iAttrArr[15].Trim());
            analyResults.AxialTen = Double.Parse(iAttrArr[16].Trim());
            analyResults.TorqMax1 = Double.Parse(iAttrArr[17].Trim());
            analyResults.TorqMax2 = Double.Parse(iAttrArr[18].Trim());
            analyResults.CompTransvReinf = Double.Parse(iAttrArr[19].Trim());
            // Parsed as Int32, so a stud count written with a decimal point, such as "2.0", throws
            // FormatException.
            analyResults.CompNoOfStuds = Int32.Parse(iAttrArr[20].Trim());            
            analyResults.CompStudType = iAttrArr[21].Trim();
           
            // Kept in file order; repeated member numbers are all kept.
            origiArraylist.Add(analyResults);

            return true;
        }
        #endregion
    }
}
