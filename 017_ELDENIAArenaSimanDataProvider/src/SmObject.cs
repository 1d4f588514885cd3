namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Base class for simulation objects.
	/// </summary>
	public abstract class SmObject
	{
		protected SmObject()
		{
			// New objects start filtered.
			Filtered = true;
		}

		public bool Filtered { get; set; }
	}
}
