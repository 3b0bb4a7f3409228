using System;
using System.Collections;
using System.IO;

namespace Revit.MS
{
	/// <summary>
	/// Holds stories in insertion order; a story whose level is within 0.001 of an existing one is
	/// rejected, so each level appears once.
	/// </summary>
	public class MSCmdStory : MSCmdBase
	{
		protected ArrayList		m_cmdData;
		
		public MSCmdStory(string cmdName, string cmdComment, string cmdDesc):
			base(cmdName, cmdComment, cmdDesc)
		{
			m_cmdData = new ArrayList();
		}
		
		// Adding a story based on the name, level, story and the revit ID.
		public bool addStory(string sName, double level, bool bFLDIAP, int revitID)
		{
			// Checking to see if the Story Object already exists in the story command data list. If it
			// does then return.
			foreach (Story s in m_cmdData)
			{	
				// Levels closer than 0.001 count as the same story, for example 3.0 and 3.0004;
				// the name and other values of the second call are ignored and false is returned.
				if (Math.Abs(s.level - level) < 0.001)
					return false;
			}

			// If not add that object.
			m_cmdData.Add(new Story(sName, level, bFLDIAP, revitID));
			return true;
		}
		
		// Writing out the Story definitions in MS format
		public override void writeCmd(StreamWriter sw)
		{
			if (m_cmdData.Count == 0)    
				return;

			// *STORIES
			sw.WriteLine("*{0}  ; {1}", m_cmdName, m_cmdComment);
			sw.WriteLine(m_cmdDesc);

			foreach (Story s in m_cmdData) 
			{
				// Only the level is scaled by the length ratio; the trailing zeros are written as
				// fixed fields for every story.
				sw.WriteLine("   {0},  {1},  {2},  {3}, 0, 0, 0, 0, 0", s.sName, s.level * RevitToMS.unitConversion.LengthRatio, s.bFLDIAP ? "YES" : "NO", s.revitID);
			}
			sw.WriteLine(" ");
		}
	}
}
