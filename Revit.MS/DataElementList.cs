/*
 * Turns the rows of a "*ELEMENT" section into Element objects and works out what changed between
 * two readings of that section. The base class scanner calls AddToOriginalList for the first
 * reading, which is keyed by element number. It calls AddToRevisedArrayList for the second
 * reading, which keeps file order. Both readers must run before DiffOfOrigAndRevisedElementMS. The
 * diff flags revised elements New or Edit and adds Delete copies of originals that have gone. It
 * then moves elements of split members into a second list and merges each split run back into its
 * primary element. DeepCopy also rebuilds the set of section property numbers used by the original
 * elements.
 */
using System;
using System.Collections;

namespace Revit.MS
{
    /// <summary>
    /// Data list class for element
    /// </summary>
    public class DataElementList : MSDataBase
    {
        /// <summary>
        /// Holds the distinct section property numbers (iPRO) of the original elements, each stored
        /// as both key and value; DeepCopy clears and refills whatever table this property holds.
        /// </summary>
        public Hashtable UsedSectionList
        {
            set { m_UsedSectionList = value; }
            get { return m_UsedSectionList; }
        }

        private Hashtable m_UsedSectionList = new Hashtable();

        #region Constructor

        public DataElementList()
        {
            // The base scanner looks for this at the start of a trimmed line; the element rows
            // follow it.
            m_cmdName = "*ELEMENT";
        }

        #endregion

        #region Update Model Data
        /// <summary>
        /// Like the node diff, but it also pulls elements that belong to split members into
        /// splitMemList. m_OrigMSList is left as it was read.
        /// </summary>
        public ArrayList DiffOfOrigAndRevisedElementMS(ref Hashtable memberList, out ArrayList splitMemList)
        {            
            // Refreshes m_OrigDeepCopyList and UsedSectionList from the original table; the
            // comparison below reads neither and works on its own shallow clone.
            this.DeepCopy();

            // List which is composed of classes nodes
            ArrayList iList = new ArrayList();

            // List composed of elements splitted and put together
            ArrayList jList = new ArrayList();

            // Hashtable of the original elements
            Hashtable copiedHash = (Hashtable)this.m_OrigMSList.Clone();

            // Revised Hashtable
            Hashtable revisedHash = new Hashtable();  

            // Walks the revised elements in file order, so New and Edit entries reach iList in
            // that order, ahead of any Delete entries.
            for (int i = 0; i < m_RevisedMSList.Count; i++)
            {
                Element currentElement = (Element)m_RevisedMSList[i];
                
                // Lookup by element number; the clone shrinks as matches are found, so whatever is
                // left after the loop was dropped from the revised reading.
                if (copiedHash.Contains(currentElement.iEL))
                {
                    // If Editted - Return the Element
                    if (currentElement.CompareToGeometry(copiedHash[currentElement.iEL]) != 0)
                    {
                        // A non-zero CompareToGeometry result marks a change; an element that
                        // compares equal is neither flagged nor returned and never enters
                        // revisedHash.
                        currentElement.Flag = MemberStatus.Edit;
                        iList.Add(currentElement);
                        // Hashtable.Add throws on a key already present, so an element number that
                        // reaches revisedHash twice ends the diff with an exception.
                        revisedHash.Add(currentElement.iEL, currentElement);
                    }

                    copiedHash.Remove(currentElement.iEL);
                }
                else
                {
                    currentElement.Flag = MemberStatus.New;
                    iList.Add(currentElement);
                    revisedHash.Add(currentElement.iEL, currentElement);
                }
            }

            if (copiedHash.Count != 0)
            {
                foreach (DictionaryEntry o in copiedHash)
                {
                    // The Delete entry is a new copy, so the element held in m_OrigMSList keeps
                    // its own flag.
                    Element copyElement = new Element((Element)o.Value);
                    copyElement.Flag = MemberStatus.Delete;
                    iList.Add(copyElement);
                    // Deleted elements go into revisedHash too, so the split-member pass below can
                    // pick them up as well.
                    revisedHash.Add(copyElement.iEL, copyElement);
                }
            }

            // Find Splitted Elements
            if (memberList.Count > 0)
            {
                // Find Main Element in Split Members
                foreach (DictionaryEntry od in memberList)
                {                    
                    NorbeviaMember norbeviaMem = (NorbeviaMember)od.Value;
                    // A member is handled only if its primary element changed, is new or was
                    // deleted; when the primary element is unchanged, its sub-elements stay in
                    // iList even if they changed.
                    if (revisedHash.Contains(norbeviaMem.iPrimElmNo))
                    {                        
                        Element mainElm = (Element)revisedHash[norbeviaMem.iPrimElmNo];
                        jList.Add(mainElm);
                        // Moved from the change list to splitMemList; it returns to iList only
                        // through the merge step below.
                        iList.Remove(mainElm);
                        ArrayList subElmList = norbeviaMem.subElmList;
                        
                        // Sub-element numbers are unboxed as int, so the list must hold boxed
                        // Int32 values; sub-elements missing from revisedHash are skipped.
                        for (int i = 0; i <= subElmList.Count-1; i++)
                        {
                            int iEl = (int)subElmList[i];
                            if (revisedHash.Contains(iEl))
                            {
                                Element currentMem = (Element)revisedHash[iEl];
                                jList.Add(currentMem);
                                iList.Remove(currentMem);
                                
                                // Merge the other split elements into one member to revise
                                if (i == subElmList.Count - 1)  // The Last subelement
                                {
                                    // Example: primary element 10 has iN1 = 1 and iN2 = 2, its
                                    // sub-elements are [11, 12], and 12 has iN1 = 7; after the
                                    // loop element 10 has iN1 = 7 and iN2 = 2 and is back in
                                    // iList. The change is made on the same object that
                                    // revisedHash and splitMemList hold. If the last sub-element
                                    // is not in revisedHash, the primary element is not added back
                                    // and stays only in splitMemList.
                                    mainElm.iN1 = currentMem.iN1;
                                    iList.Add(mainElm);
                                }

                            }                             
                        }                        
                    }
                                                            
                }                
            }

            splitMemList = jList;

            return iList;
        }        

        /// <summary>
        /// Public entry to the protected DeepCopy, for callers that want the snapshot and section
        /// set without running a diff.
        /// </summary>
        public bool DeepCopy1()
        {
            return DeepCopy();
        }

        /// <summary>
        /// Copies each original element into m_OrigDeepCopyList, flagged Original and keyed by
        /// element number, and records every distinct iPRO; both tables are emptied first so
        /// repeated calls do not pile up.
        /// </summary>
        protected override bool DeepCopy()
        {
            m_OrigDeepCopyList.Clear();
            m_UsedSectionList.Clear();
            if (m_OrigMSList.Count != 0)
            {
                foreach (DictionaryEntry o in m_OrigMSList)
                {
                    Element copyNode = new Element((Element)o.Value);
                    copyNode.Flag = MemberStatus.Original;
                    m_OrigDeepCopyList.Add(copyNode.iEL, copyNode);
                    // Both branches add iPRO only when it is not yet a key. Example: originals
                    // with iPRO 3, 5, 3 leave UsedSectionList holding 3 and 5.
                    if (m_UsedSectionList.Count == 0) 
                        m_UsedSectionList.Add(copyNode.iPRO, copyNode.iPRO);
                    else
                    {
                        if (!m_UsedSectionList.Contains(copyNode.iPRO))
                            m_UsedSectionList.Add(copyNode.iPRO, copyNode.iPRO);
                    }
                }
            }

            // Always reports success; an empty original table leaves both tables empty.
            return true;
        }
        #endregion

        #region Reading ELEMENT of Norbevia Member Cmd
        /// <summary>
        /// Separates the data from Norbevia cmd format into class Elements and adds it to List.
        /// </summary>
        protected override bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            // Divides row into attributs split by the comma
            string sSplit = ",";
            // Field layout: 0 is the element number, 1 the type word, 2 the material and 3 the
            // section property. For BEAM, BRACE and TRUSS, 4 and 5 are node numbers, 6 the angle
            // and 7 to 12 six coordinate values. For FLOOR and WALL, 4 is the vertex count, 5 the
            // sub-division and 6 its width.
            string[] iAttrArr = row.Split(sSplit.ToCharArray());
            
            Element currentElement = new Element();

            // Int32.Parse and Double.Parse throw on text they cannot read; the base scanner prints
            // the exception and passes it on.
            currentElement.iEL = Int32.Parse(iAttrArr[0].Trim());

            // BEAM or BRACE
            if (iAttrArr[1].Trim() == "BEAM" || iAttrArr[1].Trim() == "BRACE")
            {
                // Member Type
                if (iAttrArr[1].Trim() == "BRACE")
                    currentElement.type = ElementType.BRACE;
                else
                    currentElement.type = ElementType.BEAM;
                
                // Rotation Angle
                currentElement.InitCord(6);
                currentElement.Cord[0] = Double.Parse(iAttrArr[7].Trim());
                currentElement.Cord[1] = Double.Parse(iAttrArr[8].Trim());
                currentElement.Cord[2] = Double.Parse(iAttrArr[9].Trim());
                currentElement.Cord[3] = Double.Parse(iAttrArr[10].Trim());
                currentElement.Cord[4] = Double.Parse(iAttrArr[11].Trim());
                currentElement.Cord[5] = Double.Parse(iAttrArr[12].Trim());
            } 
            
            // TRUSS
            else if(iAttrArr[1].Trim() == "TRUSS")
            {                
                currentElement.type = ElementType.TRUSS;
                
                // Rotation Angle
                currentElement.InitCord(6);
                currentElement.Cord[0] = Double.Parse(iAttrArr[7].Trim());
                currentElement.Cord[1] = Double.Parse(iAttrArr[8].Trim());
                currentElement.Cord[2] = Double.Parse(iAttrArr[9].Trim());
                currentElement.Cord[3] = Double.Parse(iAttrArr[10].Trim());
                currentElement.Cord[4] = Double.Parse(iAttrArr[11].Trim());
                currentElement.Cord[5] = Double.Parse(iAttrArr[12].Trim());
            }
            
            // PLATE
            else if (iAttrArr[1].Trim() == "FLOOR" || iAttrArr[1].Trim() == "WALL")
            {
                // Member Type
                if (iAttrArr[1].Trim() == "FLOOR")
                    currentElement.type = ElementType.FLOOR;
                else
                    currentElement.type = ElementType.WALL;

                // Sub-division
                currentElement.iSUB = Int32.Parse(iAttrArr[5].Trim());

                // Sub-division width
                currentElement.iWID = Int32.Parse(iAttrArr[6].Trim());

                currentElement.iN1 = Int32.Parse(iAttrArr[4].Trim());
                // Three values per vertex: with 4 vertices Cord holds 12 values, and vertex j sits
                // at Cord[3j] to Cord[3j+2].
                currentElement.InitCord(currentElement.iN1 * 3);
                int j = 0;
                while (j < currentElement.iN1)
                {
                    // i is the base scanner's loop index passed by reference, so each vertex line
                    // read here is skipped by that loop, which resumes after the last one.
                    i++;
                    // If there are no (x, y, z) then skip the line
                    if (strArr[i] == "")        continue;

                    string[] strCoef = strArr[i].Split(sSplit.ToCharArray());
                    currentElement.Cord[j * 3] = Double.Parse(strCoef[0].Trim());
                    currentElement.Cord[j * 3 + 1] = Double.Parse(strCoef[1].Trim());
                    currentElement.Cord[j * 3 + 2] = Double.Parse(strCoef[2].Trim());
                    j++;
                }
            }

            // Section Property
            currentElement.iMAT = Int32.Parse(iAttrArr[2].Trim());
            currentElement.iPRO = Int32.Parse(iAttrArr[3].Trim());

            // Line members take their nodes here; FLOOR and WALL keep the vertex count set above,
            // as the revised reader does.
            if (currentElement.type <= ElementType.TRUSS)
            {
                // Field 5 goes to iN1 and field 4 to iN2, the reverse of their order in the row.
                currentElement.iN1 = Int32.Parse(iAttrArr[5].Trim());
                currentElement.iN2 = Int32.Parse(iAttrArr[4].Trim());
            }

            if (currentElement.type <= ElementType.TRUSS)
            {
                    currentElement.angle = Double.Parse(iAttrArr[6].Trim());
            }
            
            // Add throws if the element number is already in the table.
            origiHashtable.Add(currentElement.iEL, currentElement);

            return true;
        }

        /// <summary>
        /// Uses the same row layout as AddToOriginalList, but line members get their node numbers
        /// inside each branch. The element is appended to a list, which keeps file order and allows
        /// repeated element numbers.
        /// </summary>
        protected override bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            string sSplit = ",";
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            Element currentElement = new Element();

            currentElement.iEL = Int32.Parse(iAttrArr[0].Trim());

            // BEAM or BRACE
            if (iAttrArr[1].Trim() == "BEAM" || iAttrArr[1].Trim() == "BRACE")
            {
                // Member Type
                if (iAttrArr[1].Trim() == "BRACE")
                    currentElement.type = ElementType.BRACE;
                else
                    currentElement.type = ElementType.BEAM;

                // Rotation Angle
                currentElement.InitCord(6);

                currentElement.iN1 = Int32.Parse(iAttrArr[5].Trim());
                currentElement.iN2 = Int32.Parse(iAttrArr[4].Trim());

                currentElement.Cord[0] = Double.Parse(iAttrArr[7].Trim());
                currentElement.Cord[1] = Double.Parse(iAttrArr[8].Trim());
                currentElement.Cord[2] = Double.Parse(iAttrArr[9].Trim());
                currentElement.Cord[3] = Double.Parse(iAttrArr[10].Trim());
                currentElement.Cord[4] = Double.Parse(iAttrArr[11].Trim());
                currentElement.Cord[5] = Double.Parse(iAttrArr[12].Trim());
            }

            // TRUSS
            else if (iAttrArr[1].Trim() == "TRUSS")
            {
                currentElement.type = ElementType.TRUSS;

                // Rotation Angle
                currentElement.InitCord(6);
                currentElement.iN1 = Int32.Parse(iAttrArr[5].Trim());
                currentElement.iN2 = Int32.Parse(iAttrArr[4].Trim());
                currentElement.Cord[0] = Double.Parse(iAttrArr[7].Trim());
                currentElement.Cord[1] = Double.Parse(iAttrArr[8].Trim());
                currentElement.Cord[2] = Double.Parse(iAttrArr[9].Trim());
                currentElement.Cord[3] = Double.Parse(iAttrArr[10].Trim());
                currentElement.Cord[4] = Double.Parse(iAttrArr[11].Trim());
                currentElement.Cord[5] = Double.Parse(iAttrArr[12].Trim());
            }

            // PLATE
            else if (iAttrArr[1].Trim() == "FLOOR" || iAttrArr[1].Trim() == "WALL")
            {
                // Member Type
                if (iAttrArr[1].Trim() == "FLOOR")
                    currentElement.type = ElementType.FLOOR;
                else
                    currentElement.type = ElementType.WALL;

                // Sub-division
                currentElement.iSUB = Int32.Parse(iAttrArr[5].Trim());

                // Sub-division width
                currentElement.iWID = Int32.Parse(iAttrArr[6].Trim());

                currentElement.iN1 = Int32.Parse(iAttrArr[4].Trim());
                currentElement.InitCord(currentElement.iN1 * 3);
                int j = 0;
                while (j < currentElement.iN1)
                {
                    // Advances the shared index as in AddToOriginalList; an exactly empty line is
                    // passed over without counting as a vertex.
                    i++;
                    // If there are no (x, y, z) then skip the line
                    if (strArr[i] == "") continue;

                    string[] strCoef = strArr[i].Split(sSplit.ToCharArray());
                    currentElement.Cord[j * 3] = Double.Parse(strCoef[0].Trim());
                    currentElement.Cord[j * 3 + 1] = Double.Parse(strCoef[1].Trim());
                    currentElement.Cord[j * 3 + 2] = Double.Parse(strCoef[2].Trim());
                    j++;
                }
            }

            // Section Property
            currentElement.iMAT = Int32.Parse(iAttrArr[2].Trim());
            currentElement.iPRO = Int32.Parse(iAttrArr[3].Trim());

            // As in the original reader, field 6 is the angle only for types up to TRUSS; for
            // FLOOR and WALL it is the sub-division width.
            if (currentElement.type <= ElementType.TRUSS)
                currentElement.angle = Double.Parse(iAttrArr[6].Trim());
            
            // File order here fixes the order of New and Edit entries in the diff result.
            origiArraylist.Add(currentElement);

            return true;
        }
        #endregion
    }
}
