namespace SolvoTro.IxsaVex.Charting
{
	using System.Drawing.Drawing2D;
	using SolvoTro.IxsaVex.Styles;


	/// <summary>
	/// Value type holding the axis decoration settings. The default instance has every flag false
	/// and every number zero.
	/// </summary>
	public struct AxisDecorRules
	{
		/***********************************************************************
			CS_Members_CS*
		***********************************************************************/
		#region Members
		bool propDoDecor;
		bool propIsLog;
		double propFirstDataPoint;
		double propFirst;
		double propInterval;
		double propCutoff;
		#endregion


		/***********************************************************************
			CS_Properties_CS*
		***********************************************************************/
		#region Properties
		/// <summary>
		/// Gets or sets the set do tick decor value.
		/// </summary>
		/// <value>The set do tick decor.</value>
		public bool DoDecor
		{
			get { return propDoDecor; }
			set { propDoDecor = value; }
		}

		/// <summary>
		/// Gets or sets the set is log value.
		/// </summary>
		/// <value>The set is log.</value>
		public bool IsLog
		{
			get { return propIsLog; }
			set { propIsLog = value; }
		}

		/// <summary>
		/// Gets or sets the first data point.
		/// </summary>
		/// <value>The first data pointl.</value>
		public double FirstDataPoint
		{
			get { return propFirstDataPoint; }
			set { propFirstDataPoint = value; }
		}

		/// <summary>
		/// Gets or sets the first.
		/// </summary>
		/// <value>The first.</value>
		public double First
		{
			get { return propFirst; }
			set { propFirst = value; }
		}

		/// <summary>
		/// Gets or sets the interval.
		/// </summary>
		/// <value>The interval.</value>
		public double Interval
		{
			get { return propInterval; }
			set { propInterval = value; }
		}

		/// <summary>
		/// Gets or sets the cutoff.
		/// </summary>
		/// <value>The cutoff.</value>
		public double Cutoff
		{
			get { return propCutoff; }
			set { propCutoff = value; }
		}

		#endregion

		/***********************************************************************
			CS_Constructors_CS*
		***********************************************************************/
		#region Constructors
		/// <summary>
		/// Initializes a new instance of the <see cref="AxisDecorRules"/> struct.
		/// </summary>
		/// <param name="bDoDecor">if set to <c>true</c> [b do tick decor].</param>
		/// <param name="bIsLog">if set to <c>true</c> [b is log].</param>
		/// <param name="firstDataPoint">The first data point.</param>
		/// <param name="first">The first.</param>
		/// <param name="interval">The interval.</param>
		/// <param name="cutoff">The cutoff.</param>
		public AxisDecorRules(bool bDoDecor, bool bIsLog, double firstDataPoint, double first, double interval, double cutoff)
		{
			// A struct constructor must assign every field before it returns, so all six are set
			// here.
			propDoDecor = bDoDecor;
			propIsLog = bIsLog;
			propFirstDataPoint = firstDataPoint;
			propFirst = first;
			propInterval = interval;
			propCutoff = cutoff;
		}
		#endregion

	}
}
