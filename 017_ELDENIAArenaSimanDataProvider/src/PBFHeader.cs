namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Wrapper for batch run header information.
	/// </summary>
	public class PBFHeader
	{
		/// <summary>
		/// Filled by ParseHeader in this field order, which matches the file.
		/// </summary>
		public int MaxEntities;
		public int BaseTimeUnits;
		public double BaseTimeUnitsPerHour;
		public double HoursPerDay;
		public double StartDateTime;
		public int MaxReplications;

		public PBFHeader() {}
	}
}
