/*
 * Gathers frame release records in insertion order and writes them as one command block.
 * Duplicates are not checked, so each call to either add method yields one output line.
 */
using System.Collections;
using System.IO;

namespace Revit.MS
{
	public struct FrameRls
	{
		public int		iEl;
		public bool		bValue;
		public string	flag_i;
		public double	Fxi;
		public double	Fyi;
		public double	Fzi;
		public double	Mxi;
		public double	Myi;
		public double	Mzi;
		public string	flag_j;
		public double	Fxj;
		public double	Fyj;
		public double	Fzj;
		public double	Mxj;
		public double	Myj;
		public double	Mzj;
		public string	group;

		public FrameRls(int iEl, bool bValue, string flag_i, double Fxi, double Fyi, double Fzi, double Mxi, double Myi, double Mzi, string flag_j, double Fxj, double Fyj, double Fzj, double Mxj, double Myj, double Mzj, string group)
		{
			this.iEl = iEl;
			this.bValue = bValue;
			this.flag_i = flag_i;
			this.Fxi = Fxi;
			this.Fyi = Fyi;
			this.Fzi = Fzi;
			this.Mxi = Mxi;
			this.Myi = Myi;
			this.Mzi = Mzi;
			this.flag_j = flag_j;
			this.Fxj = Fxj;
			this.Fyj = Fyj;
			this.Fzj = Fzj;
			this.Mxj = Mxj;
			this.Myj = Myj;
			this.Mzj = Mzj;
			this.group = group;
		}
	}

	public class MSCmdFrameRls:MSCmdBase
	{
		protected ArrayList		m_cmdData;

		public MSCmdFrameRls(string cmdName, string cmdComment, string cmdDesc):
			base(cmdName, cmdComment, cmdDesc)
		{
			m_cmdData = new ArrayList();
		}

		public void addFrameRls(int iEl, bool bValue, string flag_i, double Fxi, double Fyi, double Fzi, double Mxi, double Myi, double Mzi, string flag_j, double Fxj, double Fyj, double Fzj, double Mxj, double Myj, double Mzj, string group) 
		{
			m_cmdData.Add(new FrameRls(iEl, bValue, flag_i, Fxi, Fyi, Fzi, Mxi, Myi, Mzi, flag_j, Fxj, Fyj, Fzj, Mxj, Myj, Mzj, group));
		}

		public void addFrameRls(FrameRls fr) 
		{
			// Being a struct, the record is boxed into the list as a copy.
			m_cmdData.Add(fr);
		}

		public override void writeCmd(StreamWriter sw)
		{
			// An empty list writes nothing, not even the header.
			if (m_cmdData.Count == 0)    
				return;

			// *FRAME-RELEASE
			sw.WriteLine("*{0}  ; {1}", m_cmdName, m_cmdComment);
			sw.WriteLine(m_cmdDesc);

			foreach (FrameRls fr in m_cmdData) 
			{
				// Only iEl, flag_i and flag_j reach the output; the numeric values, bValue and
				// group stay in the record unwritten.
				sw.WriteLine("   {0},  {1},  {2}", fr.iEl, fr.flag_i, fr.flag_j);
			}
			sw.WriteLine(" ");
		}
	}
}
