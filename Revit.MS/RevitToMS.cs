using System.Collections;
using System.IO;

namespace Revit.MS
{
	/// <summary>
	/// Writes an exchange file: the *VERSION block with the link version that the link manager
	/// accepts, then each command's block in the order added. It owns the length ratio that the
	/// command writers scale lengths by.
	/// </summary>
	public class RevitToMS
	{
		public const string LinkVersion = "15.02.01";

		public static UnitConversionFactors unitConversion = new UnitConversionFactors(1.0);

		private ArrayList m_cmds = new ArrayList();

		public RevitToMS(double lengthRatio)
		{
			unitConversion = new UnitConversionFactors(lengthRatio);
		}

		public void addCmd(MSCmdBase cmd)
		{
			m_cmds.Add(cmd);
		}

		public void writeFile(string fileName)
		{
			using (StreamWriter sw = new StreamWriter(fileName))
			{
				// The exchange file keeps Windows line ends, which the link manager splits on.
				sw.NewLine = "\r\n";
				sw.WriteLine("*VERSION");
				sw.WriteLine(LinkVersion);
				sw.WriteLine(" ");
				foreach (MSCmdBase cmd in m_cmds)
					cmd.writeCmd(sw);
			}
		}
	}
}
