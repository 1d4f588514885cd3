namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Summary description for Intersection.
	/// </summary>
	public class Intersection : SmObject, IHoldingAreaProvider
	{
		/// <summary>
		/// Each intersection owns exactly one holding area, created with it and exposed under both
		/// Parking and the interface property.
		/// </summary>
		private HoldingArea _parking;
		private string _name;

		/// <summary>
		/// Initializes a new instance of the Intersection class.
		/// </summary>
		public Intersection(string name) : base()
		{
			_parking = new HoldingArea(this);
			_name = name;
		}

		/// <summary>
		/// Gets the name of the intersection.
		/// </summary>
		public string Name
		{
			get { return _name; }
		}

		/// <summary>
		/// Gets the parking area.
		/// </summary>
		public HoldingArea Parking
		{
			get { return _parking; }
		}

		/// <summary>
		/// Same instance as Parking, so the interface and class views never diverge.
		/// </summary>
		HoldingArea IHoldingAreaProvider.HoldingArea
		{
			get { return _parking; }
		}

	}
}
