namespace Revit.MS
{
	/// <summary>
	/// Length unit of a model.
	/// </summary>
	public enum MSUnit
	{
		M,
		MM,
		FT,
		IN
	}

	/// <summary>
	/// Factors from Revit's units to the exchange file's; lengths are multiplied by LengthRatio.
	/// </summary>
	public class UnitConversionFactors
	{
		public UnitConversionFactors(double lengthRatio)
		{
			LengthRatio = lengthRatio;
		}

		public double LengthRatio { get; private set; }
	}
}
