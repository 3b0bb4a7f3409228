/*
 * Turns the rows of a "*MATERIAL-MS" section into Material objects and compares two readings of
 * it. The base scanner fills a table keyed by material number from the first reading and an
 * ordered list from the second. DiffOfOrigAndRevisedMaterialMS then flags each revised material
 * New or Edit and adds a Delete copy for each original the revised reading no longer has. No split
 * handling is done.
 */
using System;
using System.Collections;

namespace Revit.MS
{
    /// <summary>
    /// Data list class for material
    /// </summary>
    public class DataMaterialList : MSDataBase
    {
        #region Constructor

        public DataMaterialList()
        {
            // Header the base scanner matches at the start of a trimmed line.
            m_cmdName = "*MATERIAL-MS";
        }

        #endregion 

        #region Update Model Data
        /// <summary>
        /// No deep copy is taken here; matched entries are removed from a copy of m_OrigMSList, so
        /// the original table stays whole.
        /// </summary>
        public ArrayList DiffOfOrigAndRevisedMaterialMS()
        {            
            // List which is composed of classes materials
            ArrayList iList = new ArrayList();

            // Hashtable of the original materials
            Hashtable copiedHash = (Hashtable)this.m_OrigMSList.Clone();

            for (int i = 0; i < m_RevisedMSList.Count; i++)
            {
                Material currentMaterial = (Material)m_RevisedMSList[i];

                // Materials are matched by iMAT; whatever is still in the clone after the loop
                // becomes a Delete entry.
                if (copiedHash.Contains(currentMaterial.iMAT))
                {
                    // If Editted - Return the Material
                    if (currentMaterial.CompareTo(copiedHash[currentMaterial.iMAT]) != 0)
                    {
                        // Only a non-zero CompareTo counts as an edit; unchanged materials are
                        // left out of the result.
                        currentMaterial.Flag = MemberStatus.Edit;
                        iList.Add(currentMaterial);
                    }

                    copiedHash.Remove(currentMaterial.iMAT);
                }
                else
                {
                    currentMaterial.Flag = MemberStatus.New;
                    // Revised materials are flagged in place, so the objects in m_RevisedMSList
                    // carry the same flags as the returned list.
                    iList.Add(currentMaterial);
                }
            }

            if (copiedHash.Count != 0)
            {
                foreach (DictionaryEntry o in copiedHash)
                {
                    // A flagged copy, so the material held in m_OrigMSList keeps its own flag.
                    Material copyMaterial = new Material((Material)o.Value);
                    copyMaterial.Flag = MemberStatus.Delete;
                    iList.Add(copyMaterial);
                }
            }

            return iList;
        }        
        #endregion

        #region Reading MATERIAL-MS of NorbeviaMemberProperty Cmd

        /// <summary>
        /// Separates the data from Norbevia cmd format into class Materials and adds it to List.
        /// </summary>
        protected override bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            // Divides row into attributs split by the comma
            string sSplit = ",";
            // Fields: 0 is the material number, 1 the type word, 2 the name, 3 fy and 4 fc; a row
            // with fewer than five fields throws.
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            Material currentMaterial = new Material();

            currentMaterial.iMAT = Int32.Parse(iAttrArr[0].Trim());
            
            // A type word other than STEEL, CONC, SRC or USER leaves type at the value a new
            // Material starts with.
            if (iAttrArr[1].Trim() == "STEEL")
                currentMaterial.type = MaterialType.STEEL;
            else if(iAttrArr[1].Trim() == "CONC")
                currentMaterial.type = MaterialType.CONC;
            else if(iAttrArr[1].Trim() == "SRC")
                currentMaterial.type = MaterialType.SRC;
            else if(iAttrArr[1].Trim() == "USER")
                currentMaterial.type = MaterialType.USER;

            currentMaterial.mName = iAttrArr[2].Trim();
            currentMaterial.fy = Double.Parse(iAttrArr[3].Trim());
            currentMaterial.fc = Double.Parse(iAttrArr[4].Trim());            
            
            // Add throws if the material number is already in the table.
            origiHashtable.Add(currentMaterial.iMAT, currentMaterial);

            return true;
        }

        protected override bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            string sSplit = ",";
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            Material currentMaterial = new Material();

            currentMaterial.iMAT = Int32.Parse(iAttrArr[0].Trim());

            if (iAttrArr[1].Trim() == "STEEL")
                currentMaterial.type = MaterialType.STEEL;
            else if (iAttrArr[1].Trim() == "CONC")
                currentMaterial.type = MaterialType.CONC;
            else if (iAttrArr[1].Trim() == "SRC")
                currentMaterial.type = MaterialType.SRC;
            else if (iAttrArr[1].Trim() == "USER")
                currentMaterial.type = MaterialType.USER;

            currentMaterial.mName = iAttrArr[2].Trim();
            currentMaterial.fy = Double.Parse(iAttrArr[3].Trim());
            currentMaterial.fc = Double.Parse(iAttrArr[4].Trim());

            // The list keeps repeated material numbers. In the diff, a repeat no longer finds its
            // number in the clone, because the first match removed it, so it is flagged New.
            origiArraylist.Add(currentMaterial);

            return true;
        }
        #endregion
    }
}
