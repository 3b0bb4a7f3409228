namespace Revit.MS
{
	/// <summary>
	/// Line members come before plates: the readers take an angle for every type up to TRUSS.
	/// </summary>
	public enum ElementType
	{
		BEAM,
		BRACE,
		TRUSS,
		FLOOR,
		WALL
	}

	/// <summary>
	/// What a diff found for a node, element or material.
	/// </summary>
	public enum MemberStatus
	{
		Original,
		New,
		Edit,
		Delete
	}

	public enum MaterialType
	{
		STEEL,
		CONC,
		SRC,
		USER
	}

	/// <summary>
	/// Which parts of an element an edit changed.
	/// </summary>
	public struct EditStatus
	{
		public bool Original;
		public bool Cord;
		public bool Section;
		public bool Angle;
		public bool OriginalIDgone;
	}
}
