/*
 * Collects structural elements and writes them as one command block of a text file. Each Element
 * is the key of a SortedList whose value is its element number, so CompareTo also acts as the
 * duplicate test. Adding an element that compares equal to a stored one fails, and a lookup finds
 * a number by building a probe Element with the same geometry, angle and type. writeCmd re-sorts
 * the pairs by number and prints each element by type, scaling coordinates by the shared length
 * ratio.
 */
using System;
using System.IO;
using System.Collections;

namespace Revit.MS
{
	/// <summary>
	/// Cord holds flat xyz triples; because Cord is an array, copies of this struct share one
	/// coordinate array.
	/// </summary>
	public struct Element:IComparable
	{
		public int		iEL;
		public ElementType	type;
		public int		iMAT;
		public int		iPRO;
		public int		iN1;
		public int		iN2;
		public int		iN3;
		public int		iN4;
		public int		iN5;
		public int		iN6;
		public int		iN7;
		public int		iN8;
		public double[]	Cord;
		public int		ID;
		public double	angle;
		public int		iSUB;
		public string	curSection;
		public string	orgSection;
		public string	revSection;		// Section after editing elements in MS
		public string	curCordShift;
		public string	revCordShift;	
		public string	curangle;
		public string	organgle;
		public string	revangle;
		public double	exval;
		public int		iWID;
		public int      REF;	// Reference point of the wall
		public int      RPX;    // Rigid Paving X
		public int      RPY;    // Rigid Paving Y
		public int      RPZ;    // Rigid Paving Z
        public MemberStatus m_flag;
        public EditStatus FlagEdit;
        
		const double PRECISION = 0.0005; // precision = 0.5 um

		public Element(int iEL, ElementType type, int iMAT, int iPRO, int iN1, int iN2, int iN3,
			int iN4, int iSUB, int iWID, double[] Cord) 
		{
			this.iEL = iEL;
			this.type = type;
			this.iMAT = iMAT;
			this.iPRO = iPRO;
			this.iN1 = iN1;
			this.iN2 = iN2;
			this.iN3 = iN3;
			this.iN4 = iN4;
			this.iSUB = iSUB;
			this.iWID = iWID;
			this.Cord = Cord;  
			iN5 = 0;
			iN6 = 0;
			iN7 = 0;
			iN8 = 0;
			exval = 0;
			angle = 0;
            REF = 0;
            RPX = 0;
            RPY = 0;
            RPZ = 0;
            ID = 0;
            m_flag = MemberStatus.Original;
            FlagEdit.Original = true;
            FlagEdit.Cord = false;
            FlagEdit.Section = false;
            FlagEdit.Angle = false;
            FlagEdit.OriginalIDgone = false;
            curSection = "";
            orgSection = "";
            revSection = "";
            curCordShift = "";
            revCordShift = ""; 
			curangle = "";
			organgle = "";
			revangle = "";
		}

		/// <summary>
		/// iN1 is set to the number of xyz triples in Cord: 12 values give 4, and integer division
		/// makes 10 values give 3.
		/// </summary>
		public Element(int iEL, ElementType type, int iMAT, int iPRO, int iSUB, int iWID, double[] Cord) 
		{
			this.iEL = iEL;
			this.type = type;
			this.iMAT = iMAT;
			this.iPRO = iPRO;
			this.iSUB = iSUB;
			this.iWID = iWID;
			this.Cord = Cord;
			iN1 = Cord.Length/3;
			iN2 = 0;
			iN3 = 0;
			iN4 = 0;
			iN5 = 0;
			iN6 = 0;
			iN7 = 0;
			iN8 = 0;
			exval = 0;
			angle = 0;
			ID = 0;
            REF = 0;
            RPX = 0; 
            RPY = 0;
            RPZ = 0;
			m_flag = MemberStatus.Original;
			FlagEdit.Original = true;
			FlagEdit.Cord = false;
			FlagEdit.Section = false;
			FlagEdit.Angle = false;
			FlagEdit.OriginalIDgone = false;
			curSection = "";
			orgSection = ""; 
			revSection = "";
			curCordShift = "";
			revCordShift = "";
			curangle = "";
			organgle = "";
			revangle = "";
		}
       
        /// <summary>
        /// Replaces Cord with a new zero-filled array instead of resizing the old one; called on a
        /// struct copy, only that copy sees the new array.
        /// </summary>
        public void InitCord(int iCordNum)
        {
            double[] arr = new double[iCordNum];
            this.Cord = arr;
        }

		public MemberStatus Flag
		{
			get {return m_flag; }
			set { m_flag = value; }
		}


		public Element(int iEL, ElementType type, int iMAT, int iPRO, int iN1, int iN2, double angle, double[] Cord) 
		{
			this.iEL = iEL;
			this.type = type;
			this.iMAT = iMAT;
			this.iPRO = iPRO;
			this.iN1 = iN1;
			this.iN2 = iN2;
			this.angle = angle;
			this.Cord = Cord;
			iN3 = 0;
			iN4 = 0;
			iN5 = 0;
			iN6 = 0;
			iN7 = 0;
			iN8 = 0;
			iSUB = 0;
			exval = 0;
			iWID = 0;
            ID = 0; 
            REF = 0;
            RPX = 0;
            RPY = 0;
            RPZ = 0;
            m_flag = MemberStatus.Original;
            FlagEdit.Original = true;
			FlagEdit.Cord = false;
			FlagEdit.Section = false;
			FlagEdit.Angle = false;
			FlagEdit.OriginalIDgone = false;
			curSection = "";
			orgSection = ""; 
			revSection = "";
			curCordShift = "";
			revCordShift = "";
			curangle = "";
			organgle = "";
			revangle = "";
		}

        /// <summary>
        /// Only number, type, iMAT, iPRO, iN1, iN2, angle and Cord are copied, with Cord referring
        /// to the source's array; everything else is reset.
        /// </summary>
        public Element(Element el)
        {
            this.iEL = el.iEL;
            this.type = el.type;
            this.iMAT = el.iMAT;
            this.iPRO = el.iPRO;
            this.iN1 = el.iN1;
            this.iN2 = el.iN2;
            this.angle = el.angle;
            this.Cord = el.Cord;
            this.iN3 = 0;
            this.iN4 = 0;
            this.iN5 = 0;
            this.iN6 = 0;
            this.iN7 = 0;
            this.iN8 = 0;
            this.iSUB = 0;
            this.exval = 0;
            this.iWID = 0;
            this.ID = 0;   
            this.REF = 0;
            this.RPX = 0;
            this.RPY = 0;
            this.RPZ = 0;
            this.m_flag = MemberStatus.Original;
            this.FlagEdit.Original = true;
            this.FlagEdit.Cord = false;
            this.FlagEdit.Section = false;
            this.FlagEdit.Angle = false; 
            this.FlagEdit.OriginalIDgone = false;
            this.curSection = "";
            this.orgSection = "";
            this.revSection = "";
            this.curCordShift = "";
            this.revCordShift = ""; 
            this.curangle = "";
            this.organgle = "";
            this.revangle = "";
        }

		/// <summary>
		/// Coordinates are compared in index order with a 0.0005 tolerance, and only when every
		/// pair is within it do the exact angle and then the type decide. Cord[0] of 1.0000 against
		/// 1.0003 counts as equal and the next value is checked, while 1.0000 against 1.0010
		/// returns -1 at once.
		/// </summary>
		public int CompareTo(Object obj)
		{
			Element e = (Element)obj;

			// Arrays of different length order by length, so line members and plates can share
			// one sorted list.
			if (Cord.Length == e.Cord.Length) 
			{
				for (int i = 0; i < Cord.Length; i++)
				{
					if (Cord[i] - e.Cord[i] > PRECISION)
						return 1;
					else if (Cord[i] - e.Cord[i] < -PRECISION) 
						return -1;
				}
			}
			else
				return Cord.Length > e.Cord.Length ? 1 : -1;

			// these two elements are the same in geometry
			// however, they may still have different angle
			if (angle > e.angle)
				return 1;
			else if (angle < e.angle)
				return -1;
			else if (type > e.type)
				return 1;
			else if (type < e.type)
				return -1;			
			else 
				return 0;
		}

		/// <summary>
		/// Six-value members match in either direction, so (0,0,0, 5,0,0) equals (5,0,0, 0,0,0),
		/// and any mismatch returns -1, never 1. Other lengths are ordered value by value only when
		/// they agree; unequal lengths go straight to the tests below.
		/// </summary>
		public int CompareToGeometry(Object obj)
		{
			Element e = (Element)obj;
	
			if (Cord.Length == 6)
			{
				if ( ((Math.Abs(Cord[0] - e.Cord[0]) < PRECISION &&
					Math.Abs(Cord[1] - e.Cord[1]) < PRECISION && 
					Math.Abs(Cord[2] - e.Cord[2]) < PRECISION &&
					Math.Abs(Cord[3] - e.Cord[3]) < PRECISION && 
					Math.Abs(Cord[4] - e.Cord[4]) < PRECISION && 
					Math.Abs(Cord[5] - e.Cord[5]) < PRECISION)) ||
					(Math.Abs(Cord[0] - e.Cord[3]) < PRECISION &&
					Math.Abs(Cord[1] - e.Cord[4]) < PRECISION && 
					Math.Abs(Cord[2] - e.Cord[5]) < PRECISION &&
					Math.Abs(Cord[3] - e.Cord[0]) < PRECISION && 
					Math.Abs(Cord[4] - e.Cord[1]) < PRECISION && 
					Math.Abs(Cord[5] - e.Cord[2]) < PRECISION))
				{
					// already exists
				}
				else
					return -1;
			}
			else 
			{
				if (Cord.Length == e.Cord.Length)
				{
					for (int i = 0; i < Cord.Length; i++)
					{
						if (Cord[i] - e.Cord[i] > PRECISION)
							return 1;
						else if (Cord[i] - e.Cord[i] < -PRECISION) 
							return -1;
					}
				}
			}

			// A larger iSUB here gives 1, otherwise a larger iWID here gives -1, so equal geometry
			// and type can still return 0 when iSUB is smaller.
			if (type > e.type)
				return 1;
			else if (type < e.type)
				return -1; 
			else if (iSUB > e.iSUB)
				return 1;
			else if (iWID > e.iWID)
				return -1;
			else 	
				return 0;
		}

		/// <summary>
		/// Only reports whether the angles differ, as 1 or 0. Both are first brought into the range
		/// 0 to under 360, so -90 becomes 270 and 450 becomes 90.
		/// </summary>
		public int CompareToAng(Object obj)
		{
			Element e = (Element)obj;
			double albEA = e.angle % 360;
			double arvEA = angle % 360;
						
			if (albEA < 0) albEA = albEA + 360;
			if (arvEA < 0) arvEA = arvEA + 360;

			if ((albEA - arvEA) > PRECISION || (albEA - arvEA) < -PRECISION) 
				return 1;
			else
				return 0;
		}
	}

	public class MSCmdElement:MSCmdBase
	{
		protected SortedList	m_cmdData;

		public MSCmdElement(string cmdName, string cmdComment, string cmdDesc):
			base(cmdName, cmdComment, cmdDesc)
		{
			m_cmdData = new SortedList();
		}

		// Edit: Fix7b. Member cannot share the same iEL number.
		internal System.Collections.IList elements
		{
			// Keys come back in CompareTo order, not in element-number order.
			get { return m_cmdData.GetKeyList(); }
		}

		public int addElement(ElementType type, int iMAT, int iPRO, int iN1, int iN2, double angle, double[] Cord)
		{
			// A rejected add leaves Count unchanged, so after three elements and one duplicate the
			// next accepted element still gets 4.
			int i = m_cmdData.Count + 1;

			// Edit: Fix7b. Member cannot share the same iEL number. Simply return -1.
			try
			{
				// Add throws ArgumentException when a key compares equal, whatever the material or
				// property.
				m_cmdData.Add(new Element(i, type, iMAT, iPRO, iN1, iN2, angle, Cord), i);
				return i;
			}
			catch (ArgumentException)
			{
				return -1;
			}
		}

		public int addElement(ElementType type, int iMAT, int iPRO, int iN1, int iN2, int iN3, int iN4,
			int iSUB, int iWID, double[] Cord)
		{
			int i = m_cmdData.Count + 1;

			// Edit: Fix7b.
			try
			{
				m_cmdData.Add(new Element(i, type, iMAT, iPRO, iN1, iN2, iN3, iN4, iSUB, iWID, Cord), i);
				return i;
			}
			catch (ArgumentException)
			{
				return -1;
			}
		}

		public int addElement(ElementType type, int iMAT, int iPRO, int iSUB, int iWID, double[] Cord)
		{
			int i = m_cmdData.Count + 1;

			// Edit: Fix7b.
			try
			{
				m_cmdData.Add(new Element(i, type, iMAT, iPRO, iSUB, iWID, Cord), i);
				return i;
			}
			catch (ArgumentException)
			{
				return -1;
			}
		}

		public int getElementNumber(ElementType type, int iN1, int iN2, double angle, double[] Cord)
		{
			object n;
			// Zeros for number, material and property do not matter because CompareTo ignores
			// them; the indexer yields null when no key matches.
			n = m_cmdData[new Element(0, type, 0, 0, iN1, iN2, angle, Cord)];
			if (n == null)
			{
				// If the first lookup fails, it is repeated with the ends swapped.
				n = m_cmdData[new Element(0, type, 0, 0, iN2, iN1, angle, new double[] { Cord[3], Cord[4], Cord[5], Cord[0], Cord[1], Cord[2] })];
				if (n == null)
					return -1;
			}

			return (int)n;
		}
		
		public int getElementNumber(ElementType type, int iN1, int iN2, int iN3, int iN4, double[] Cord)
		{
			object n;
			n = m_cmdData[new Element(0, type, 0, 0, iN1, iN2, iN3, iN4, 0, 0, Cord)];
			if (n == null)
				return -1;

			return (int)n;
		}

		public int getElementNumber(ElementType type, double[] Cord)
		{
			object n;
			n = m_cmdData[new Element(0, type, 0, 0, 0, 0, Cord)];
			if (n == null)
				return -1;

			return (int)n;
		}
		
		public override void writeCmd(StreamWriter sw) 
		{
			// An empty list writes nothing, not even the header.
			if (m_cmdData.Count == 0)    
				return;

			// *ELEMENT
			sw.WriteLine("*{0}  ; {1}", m_cmdName, m_cmdComment);
			sw.WriteLine(m_cmdDesc);
			
			// reordering element data list, from m_cmdData to tmpList.
			// This is necessary to maintain the elements in MS ordered by the number (iEL),
			// after any nodes are removed from cmdData.
			IDictionaryEnumerator it = m_cmdData.GetEnumerator();
			SortedList tmpList = new SortedList();
			while(it.MoveNext()) 
			{
				// Key and value swap places, so tmpList yields elements in ascending number order.
				tmpList.Add(it.Value, it.Key);
			} 
			
			IList vl = tmpList.GetValueList();            
			
			for (int i = 0; i < vl.Count; i++) 
			{
				Element e = (Element)vl[i];
				// Types other than the four listed produce no output.
				switch (e.type)
				{
					case ElementType.BEAM:
					case ElementType.BRACE:
						// Only the first six values are scaled; since Cord is shared by reference,
						// the array held in m_cmdData is scaled as well.
						for (int k = 0; k < 6; k++) 
							e.Cord[k] = e.Cord[k] * RevitToMS.unitConversion.LengthRatio;

						sw.WriteLine("   {0},  {1},  {2},  {3}, {4}, {5}, {6}, {7},  {8},  {9},  {10}, {11}, {12}",
							e.iEL, e.type.ToString(), 
							e.iMAT, e.iPRO,	e.iN1, e.iN2, e.angle, e.Cord[0], e.Cord[1],
							e.Cord[2], e.Cord[3], e.Cord[4], e.Cord[5]);
						break;
					case ElementType.WALL:
					case ElementType.FLOOR:
						string	s;
						s = "";
						for (int k = 0; k < e.Cord.Length; k++) 
							e.Cord[k] = e.Cord[k] * RevitToMS.unitConversion.LengthRatio;

						// iN1, the triple count from the outline constructor, tells how many
						// coordinate lines follow this header.
						s = e.iEL + ", " + e.type + ", " + e.iMAT + ", " + e.iPRO + ", " + e.iN1 
							+ ", " + e.iSUB + ", " + e.iWID;
						sw.WriteLine(s);
						// Write the node coordinates of walls and floors
						for (int k = 0; k < e.Cord.Length; k +=3)
						{
							// Format #.000 keeps three decimals and drops a leading zero: 12.3456
							// prints 12.346 and 0.5 prints .500.
							s = "   " + e.Cord[k].ToString("#.000") + ", " + e.Cord[k+1].ToString("#.000")
								+ ", " + e.Cord[k+2].ToString("#.000");
							sw.WriteLine(s);
						}
                        break;

				}                
			}
			sw.WriteLine(" ");
		}

	}
}
