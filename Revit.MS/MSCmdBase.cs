using System.IO;

namespace Revit.MS
{
	/// <summary>
	/// One command block of the exchange file: "*name  ; comment", the description line, then
	/// the rows that the subclass writes.
	/// </summary>
	public abstract class MSCmdBase
	{
		protected string	m_cmdName;
		protected string	m_cmdComment;
		protected string	m_cmdDesc;

		protected MSCmdBase(string cmdName, string cmdComment, string cmdDesc)
		{
			m_cmdName = cmdName;
			m_cmdComment = cmdComment;
			m_cmdDesc = cmdDesc;
		}

		public abstract void writeCmd(StreamWriter sw);
	}
}
