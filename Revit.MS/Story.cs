/*
 * Stores one story's name, level, floor-diaphragm flag and revitID, all set by its single
 * constructor.
 */
namespace Revit.MS
{
	public struct Story
	{
		public string	sName;
		public double	level;
		public bool		bFLDIAP;	// floor diaphragm
		public int		revitID;

		public Story(string sName, double level, bool bFLDIAP, int revitID)
		{
			this.sName = sName;
			this.level = level;
			this.bFLDIAP = bFLDIAP;
			this.revitID = revitID;
		}
	}
}
