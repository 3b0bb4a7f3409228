using System;
using System.Collections;

namespace Revit.MS
{
    /// <summary>
    /// Data list class for node
    /// </summary>
    public class DataNodeList : MSDataBase
    {
        #region Constructor

        public DataNodeList()
        {
            m_cmdName = "*NODE";
        }

        #endregion
        

        #region Update Model Data
        /// <summary>
        /// Returns revised nodes flagged New or Edit, then removed originals flagged Delete.
        /// Unchanged nodes are left out.
        /// </summary>
        public ArrayList DiffOfOrigAndRevisedNodeMS()
        {            
            // The deep copy is taken first; the loop below removes matched entries from a copy of
            // m_OrigMSList, so the originals stay whole for a later diff.
            this.DeepCopy();

            // List which is composed of classes nodes
            ArrayList iList = new ArrayList();

            // Hashtable of the original nodes
            Hashtable copiedHash = (Hashtable)this.m_OrigMSList.Clone();

            for (int i = 0; i < m_RevisedMSList.Count; i++)
            {
                Node currentNode = (Node)m_RevisedMSList[i];

                if (copiedHash.Contains(currentNode.iNo))
                {
                    // If Editted - Return the Node
                    if (currentNode.CompareTo(copiedHash[currentNode.iNo]) != 0)
                    {
                        currentNode.Flag = MemberStatus.Edit;
                        iList.Add(currentNode);
                    }

                    // After the loop, whatever is still in the table is an original with no
                    // revised counterpart.
                    copiedHash.Remove(currentNode.iNo);
                }
                else
                {
                    currentNode.Flag = MemberStatus.New;
                    iList.Add(currentNode);
                }
            }

            if (copiedHash.Count != 0)
            {
                foreach (DictionaryEntry o in copiedHash)
                {
                    // Deleted entries are new copies, so setting their flag leaves the stored
                    // original untouched.
                    Node copyNode = new Node((Node)o.Value);
                    copyNode.Flag = MemberStatus.Delete;
                    iList.Add(copyNode);
                }
            }

            return iList;
        }        
        #endregion

        protected override bool DeepCopy()
        {
            m_OrigDeepCopyList.Clear();
            if (m_OrigMSList.Count != 0)
            {                
                foreach (DictionaryEntry o in m_OrigMSList)
                {
                    Node copyNode = new Node((Node)o.Value);
                    copyNode.Flag = MemberStatus.Original;
                    m_OrigDeepCopyList.Add(copyNode.iNo, copyNode);
                }
            }

            return true;
        }


        #region Reading NODE of NorbeviaMemberSection Cmd
        /// <summary>
        /// Separates the data from Norbevia cmd format into class Nodes and adds it to List.
        /// </summary>
        protected override bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            // Divides row into attributs split by the comma
            string sSplit = ",";
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            Node currentNode = new Node();
            
            // Row format: number, x, y, z. Rows with fewer fields throw and end the read.
            currentNode.iNo = Int32.Parse(iAttrArr[0].Trim());
            currentNode.cx = Double.Parse(iAttrArr[1].Trim());
            currentNode.cy = Double.Parse(iAttrArr[2].Trim());
            currentNode.cz = Double.Parse(iAttrArr[3].Trim());

            // A repeated node number throws here, so the original block must hold unique numbers.
            origiHashtable.Add(currentNode.iNo, currentNode);

            return true;
        }

        protected override bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            string sSplit = ",";
            string[] iAttrArr = row.Split(sSplit.ToCharArray());

            Node currentNode = new Node();

            currentNode.iNo = Int32.Parse(iAttrArr[0].Trim());
            currentNode.cx = Double.Parse(iAttrArr[1].Trim());
            currentNode.cy = Double.Parse(iAttrArr[2].Trim());
            currentNode.cz = Double.Parse(iAttrArr[3].Trim());

            origiArraylist.Add(currentNode);

            return true;
        }
        #endregion
    }
}
