/*
 * Describes one material, set either through DB and name (dataOption 1) or through explicit
 * property values (dataOption 2). A copy constructor duplicates every field, and CompareTo matches
 * materials by type and, for steel, by fy.
 */
using System;

namespace Revit.MS
{
	public struct Material:IComparable
	{
		const double PRECISION	= 1e-10;	// 10 pa

		public int			iMAT;
		public MaterialType type;
		public string		mName;
		// CD
		public double		spHeat;
		public double		heatCo;
		// PM

		public string		Plast;
		public char			tUnit;
		public bool			bMass;
		public int			dataOption;
		// from DB
		public string		DB;
		public string		name;		// name of material from DB
		// from according to the material
		public double		elast;
		public double		poisn;
		public double		thermal;
		public double		den;
		public double		mass;
		public double		fu;
		public double		fy;
		public double		fc;

		public MemberStatus	m_flag;

        // Constructor. Used if the material is CD, CE, or E
		public Material(int iMAT, MaterialType type, string mName, double spHeat, double heatCo,
			bool bMass, string DB, string name)
		{
			this.iMAT = iMAT;
			this.type = type;
			this.mName = mName;
			this.spHeat = spHeat;
			this.heatCo = heatCo;
			this.bMass = bMass;
			this.DB = DB;
			this.name = name;

			Plast = "";
			tUnit = 'C';
			// dataOption 1 goes with the DB and name set above; every numeric property stays zero
			// and tUnit is 'C'.
			dataOption = 1;

			elast = 0;
			poisn = 0;
			thermal = 0;
			den = 0;
			mass = 0;
			fu = 0;
			fy = 0;
			fc = 0;

			m_flag = MemberStatus.Original;
		}

		// Constructor. Used if the material is S. 
		public Material(int iMAT, MaterialType type, string mName, bool bMass,
			double elast, double poisn, double thermal, double den, double fu, double fy, double fc)
		{
			this.iMAT = iMAT;
			this.type = type;
			this.mName = mName;
			this.elast = elast;
			this.poisn = poisn;
			this.thermal = thermal;
			this.den = den;

			spHeat = 0;
			heatCo = 0;
			this.bMass = bMass;
			DB = "";
			name = "";
			this.fu = fu;
			this.fy = fy;
			this.fc = fc;
		
			Plast = "";
			tUnit = 'C';
			// dataOption 2 goes with the explicit values; DB and name stay empty, and mass is zero
			// here as in the other constructor.
			dataOption = 2;
			mass = 0;
			m_flag = MemberStatus.Original;
		}

		/// <summary>
		/// Copies m_flag too, while the other constructors reset it to Original.
		/// </summary>
		public Material(Material mat)
		{
			this.iMAT = mat.iMAT;
			this.type = mat.type;
			this.mName = mat.mName;
			this.spHeat = mat.spHeat;
			this.heatCo = mat.heatCo;
			this.bMass = mat.bMass;
			this.DB = mat.DB;
			this.name = mat.name;
			this.elast = mat.elast;
			this.poisn = mat.poisn;
			this.thermal = mat.thermal;
			this.den = mat.den;
			this.mass = mat.mass;
			this.fu = mat.fu;
			this.fy = mat.fy;
			this.fc = mat.fc;
		
			Plast = mat.Plast;
			tUnit = mat.tUnit;
			dataOption = mat.dataOption;
			m_flag = mat.m_flag;
		}

		#region IComparable Members

		/// <summary>
		/// Materials of different type compare as 1 in both directions. Steel of the same type is
		/// ordered by fy with a 1e-10 tolerance, so 345 against 250 gives 1; any other same-type
		/// pair gives 0.
		/// </summary>
		public int CompareTo(object obj)
		{
			Material mat = (Material)obj;

			if (type != mat.type) 
				return 1;

			if (type == MaterialType.STEEL)
			{
				if ((fy - mat.fy) > PRECISION)
					return 1;
				else if ((fy - mat.fy) < -PRECISION)
					return -1;
			}
			return 0;
		}
		#endregion

		public MemberStatus Flag
		{
			get {return m_flag; }
			set { m_flag = value; }
		}
	}
}
