/*
 * Reads a "*REVITMGTMAP" section of rows that pair an element id with a number and a type word. It
 * exposes the original reading as a table keyed by the id.
 */
using System;
using System.Collections;

namespace Revit.MS
{

    /// <summary>
    /// Data list class for the Revit element map
    /// </summary>
    public class DataRevitMSMappingList : MSDataBase
    {
        /// <summary>
        /// list of RevitMSElement map from NORBEVIA
        /// </summary>
        public Hashtable RevitMSMappingList
        {
            // Returns the same table object that ReadOriginalMSCmd clears and fills, so it is
            // empty until that reader has run.
            get { return m_OrigMSList; }
        }
        

        #region Constructor
       
        public DataRevitMSMappingList()
        {
            m_cmdName = "*REVITMGTMAP";
        }
        #endregion 
        
        #region Reading REVITMGTMAP of NORBEVIA Cmd

        protected override bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            string sSplit = ",";
            // Fields: 0 is the id, 1 the number and 2 the type text; only the first two must parse
            // as Int32.
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            RevitMSElementMap mapItem = new RevitMSElementMap();

            mapItem.m_idRevitElementID = Int32.Parse(iAttrArr[0].Trim());
            mapItem.m_iMSNumber = Int32.Parse(iAttrArr[1].Trim());
            mapItem.m_sMSType = iAttrArr[2].Trim();

            // Add throws when an id appears twice in the section.
            origiHashtable.Add(mapItem.m_idRevitElementID, mapItem);

            return true;
        }

        protected override bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            string sSplit = ",";
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            RevitMSElementMap mapItem = new RevitMSElementMap();

            mapItem.m_idRevitElementID = Int32.Parse(iAttrArr[0].Trim());
            mapItem.m_iMSNumber = Int32.Parse(iAttrArr[1].Trim());
            mapItem.m_sMSType = iAttrArr[2].Trim();

            // The list keeps every row, repeats included.
            origiArraylist.Add(mapItem);

            return true;
        }
        #endregion
    }
}
