using System.Collections;

namespace Revit.MS
{
	/// <summary>
	/// A member split into elements: its primary element and the numbers of its other elements.
	/// </summary>
	public class NorbeviaMember
	{
		public int			iPrimElmNo;
		public ArrayList	subElmList = new ArrayList();

		public NorbeviaMember(int iPrimElmNo, params int[] subElms)
		{
			this.iPrimElmNo = iPrimElmNo;
			subElmList.AddRange(subElms);
		}
	}
}
