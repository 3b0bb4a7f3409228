using System;

namespace Revit.MS
{
    /// <summary>
    /// RevitMSElementMap - this structure includes the element's id in Revit production line
    /// The element may be Revit, Norbevia member or Norbevia element
    /// </summary>
    public struct RevitMSElementMap : IComparable
    {
        // Revit element id
        public int    m_idRevitElementID;
        // Norbevia Member number or norbevia element number
        public int    m_iMSNumber;
        // Element Type of Norbevia data BEAM, COLUMN, ...
        public string m_sMSType;

        // constructor
        public RevitMSElementMap(int idRevitElementID, int iMSNumber, string sMSType)
        {
            m_idRevitElementID = idRevitElementID;
            m_iMSNumber    = iMSNumber;
            m_sMSType      = sMSType;
        }

        #region IComparable Members
        /// <summary>
        /// Orders by type text first, then by number. Throws if obj is not a RevitMSElementMap or
        /// if m_sMSType is null.
        /// </summary>
        public int CompareTo(object obj)
        {
            RevitMSElementMap c = (RevitMSElementMap)obj;
            int diff = m_sMSType.CompareTo(c.m_sMSType);
            if (diff==0)
            {  
                // Plain subtraction can overflow for numbers of opposite sign that are far apart,
                // for example int.MaxValue minus -1.
                diff = m_iMSNumber - c.m_iMSNumber;
            }
            return diff;
        }
        #endregion
    }
}
