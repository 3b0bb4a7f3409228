using System;

namespace Revit.MS
{
	/// <summary>
	/// A node of the exchange file. Nodes compare by coordinates, each within PRECISION.
	/// </summary>
	public struct Node : IComparable
	{
		const double PRECISION = 0.0005;

		public int		iNo;
		public double	cx;
		public double	cy;
		public double	cz;
		public MemberStatus m_flag;

		public Node(Node n)
		{
			iNo = n.iNo;
			cx = n.cx;
			cy = n.cy;
			cz = n.cz;
			m_flag = n.m_flag;
		}

		public MemberStatus Flag
		{
			get { return m_flag; }
			set { m_flag = value; }
		}

		public int CompareTo(Object obj)
		{
			Node n = (Node)obj;
			foreach (double d in new double[] { cx - n.cx, cy - n.cy, cz - n.cz })
			{
				if (d > PRECISION)
					return 1;
				if (d < -PRECISION)
					return -1;
			}
			return 0;
		}
	}
}
