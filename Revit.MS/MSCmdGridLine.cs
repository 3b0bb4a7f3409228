/*
 * Collects named grid lines, each given by two X and two Y values, and writes them in insertion
 * order as one command block.
 */
using System;
using System.Collections;
using System.IO;

namespace Revit.MS
{
	public struct GridLine
	{
		public string	glName;
		public double	X1;
		public double	X2;
		public double	Y1;
		public double	Y2;

		public GridLine(string glName, double X1, double X2, double Y1, double Y2) 
		{
			this.glName = glName;
			this.X1 = X1;
			this.X2 = X2;
			this.Y1 = Y1;
			this.Y2 = Y2;
		}

		public GridLine(GridLine gl) 
		{
			this.glName = gl.glName;
			this.X1 = gl.X1;
			this.X2 = gl.X2;
			this.Y1 = gl.Y1;
			this.Y2 = gl.Y2;
		}
	}

	public class MSCmdGridLine:MSCmdBase
	{
		protected ArrayList		m_cmdData;

		public MSCmdGridLine(string cmdName, string cmdComment, string cmdDesc):
			base(cmdName, cmdComment, cmdDesc)
		{
			m_cmdData = new ArrayList();
		}
	   		
		// adding a gridline to MS command as a GridLine Object
		public void addGridLine(string glName, double X1, double X2, double Y1, double Y2)
		{
			// Values are kept as given and repeated names are not checked; unit conversion happens
			// only when writing.
			m_cmdData.Add(new GridLine(glName, X1, X2, Y1, Y2));
		}

		public override void writeCmd(StreamWriter sw) 
		{		
			if (m_cmdData.Count == 0) 
				return;
			// *GRIDLINE
			sw.WriteLine("*{0}  ; {1}", m_cmdName, m_cmdComment);
			sw.WriteLine(m_cmdDesc);
			foreach(GridLine gl in m_cmdData) 
			{
				// Each coordinate is multiplied by the length ratio at output, so X1 = 10 with a
				// ratio of 2 prints 20.
				sw.WriteLine("   {0},  {1},  {2},  {3},  {4}", gl.glName, gl.X1 * RevitToMS.unitConversion.LengthRatio, gl.X2 * RevitToMS.unitConversion.LengthRatio, gl.Y1 * RevitToMS.unitConversion.LengthRatio, gl.Y2 * RevitToMS.unitConversion.LengthRatio);
			}
			sw.WriteLine(" ");
		}
	}
}
