/*
 * Base for the section readers. It scans an array of text lines for a line starting with m_cmdName
 * and hands each later data row to a virtual hook. One hook is for the original reading, a
 * Hashtable the subclass keys; the other is for the revised reading, an ArrayList in file order.
 * Subclasses set m_cmdName in their constructors and override the hooks, which may advance the
 * shared line index to consume extra lines. The static unit and directory fields are shared by
 * every list.
 */
using System;
using System.IO;
using System.Collections;

namespace Revit.MS
{
    public class MSDataBase
    {
        #region Private Datas
        /// <summary>
        /// Filled by ReadOriginalMSCmd; each subclass chooses the key.
        /// </summary>
        protected Hashtable m_OrigMSList = new Hashtable();
        protected ArrayList m_RevisedMSList = new ArrayList();
        /// <summary>
        /// Filled only by a subclass's DeepCopy override; nothing in this class writes to it.
        /// </summary>
        protected Hashtable m_OrigDeepCopyList = new Hashtable();
        protected string m_cmdName = "";
        /// <summary>
        /// Static, so one value serves every subclass instance.
        /// </summary>
        public static UnitConversionFactors unitConversion;
        public static string programDataDir;        
        #endregion
        #region Public Methods
        public Hashtable OrigMSList
        {
            set { m_OrigMSList = value; }
            get { return m_OrigMSList; }
        }

        public ArrayList RevisedMSList
        {
            set { m_RevisedMSList = value; }
            get { return m_RevisedMSList; }
        }

        public Hashtable OrigMSDeepCopyList
        {
            get { return m_OrigDeepCopyList; }
        }
        #endregion
        #region Read MGT File
        /// <summary>
        /// Scans for the line that starts with m_cmdName and parses every following row until the
        /// next line that starts with "*". Blank lines and lines starting with ";" are skipped. A
        /// row that cannot be parsed is printed and its exception goes on to the caller.
        /// </summary>
        public Hashtable ReadOriginalMSCmd(ref string[] strArr)
        {
            // Cleared in place, so a table obtained earlier through OrigMSList sees the new rows.
            m_OrigMSList.Clear();
            // Stays false until the header is seen, so a text with no header line yields an empty
            // table.
            bool bFind = false;
            try
            {
                for (int i = 0; i < strArr.Length; i++)
                {
                    string temp = strArr[i];
                    if (temp.Trim().Length == 0)
                        continue;
                    // Prefix match on the trimmed line; a second header line only sets bFind again
                    // and does not end the section.
                    if (temp.Trim().StartsWith(m_cmdName))
                        bFind = true;
                    else if (bFind)
                    {
                        if (temp.Trim().Length == 0)
                            continue;
                        if (temp.Trim().StartsWith(";"))
                            continue;
                        else
                        {
                            if (bFind && temp.Trim().StartsWith("*"))
                                break;
                            // i is passed by reference, so the hook can read the lines after the
                            // row and move the scan past them; the hook's return value is ignored.
                            if (bFind) 
                                AddToOriginalList(temp, ref m_OrigMSList, ref i, strArr);
                        }
                    }                    
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex);
                throw;
            }
            return m_OrigMSList;
        }

        /// <summary>
        /// Runs the same scan as ReadOriginalMSCmd, feeding AddToRevisedArrayList after clearing
        /// m_RevisedMSList in place.
        /// </summary>
        public ArrayList ReadRevisedMSCmd(ref string[] strArr)
        {
            m_RevisedMSList.Clear();

            bool bFind = false;
            try
            {
                for (int i = 0; i < strArr.Length; i++)
                {
                    string temp = strArr[i];

                    if (temp.Trim().Length == 0)
                        continue;
                    if (temp.Trim().StartsWith(m_cmdName))
                        bFind = true;
                    else if (bFind)
                    {
                        if (temp.Trim().Length == 0)
                            continue;
                        if (temp.Trim().StartsWith(";"))
                            continue;
                        else
                        {
                            if (bFind && temp.Trim().StartsWith("*"))                            
                                break;

                            if(bFind) 
                                AddToRevisedArrayList(temp, ref m_RevisedMSList, ref i, strArr);                            
                        }
                    }
                }                                                
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex);
                throw;
            }

            return m_RevisedMSList;
        }        
        #endregion
        #region Read Class List

        /// <summary>
        /// The default hooks accept every row and store nothing, so a subclass that does not
        /// override one gets an empty table or list.
        /// </summary>
        virtual protected bool AddToOriginalList(string row, ref Hashtable origiHashtable, ref int i, string[] strArr)
        {
            return true;
        }

        virtual protected bool AddToRevisedArrayList(string row, ref ArrayList origiArraylist, ref int i, string[] strArr)
        {
            return true;
        }
        
        protected static MSUnit MSUnit;
        protected static MSUnit RmgUnit;
        protected static bool m_IsMSDisplayUnitChanged;

        #endregion

        #region DeepCopy
        /// <summary>
        /// The default does nothing; DataElementList and DataNodeList override it to fill
        /// m_OrigDeepCopyList.
        /// </summary>
        virtual protected bool DeepCopy()
        {
            return true;
        }
        #endregion
    }
}
