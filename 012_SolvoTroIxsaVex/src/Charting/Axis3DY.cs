namespace SolvoTro.IxsaVex.Charting
{
	using System.ComponentModel;
	using SolvoTro.IxsaVex.SeriesData;
	using System.ComponentModel.Design.Serialization;

	/// <summary>
	/// Value axis for 3D charts; it adds nothing of its own beyond identifying itself as the Y
	/// component.
	/// </summary>
	[BrowsableAttribute(true)]
	public class Axis3DY : Axis3DLinear
	{
		/***********************************************************************
			Class Constructor(s)*************************************************
		***********************************************************************/
		#region Constructor(s)
		/// <summary>
		/// Initializes a new instance of the Axis3DY class with default characteristics.
		/// </summary>
		public Axis3DY()
		{
		}
		#endregion


		/***********************************************************************
			Class Methods********************************************************
		***********************************************************************/
		#region Methods

		/// <summary>The <see cref="SeriesComponent"/> of the axis.</summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			// Tells chart types to read the Y values of each data point for this axis.
			return SeriesComponent.Y;
		}

		/// <summary>What <see cref="AxisTypes"/> this axis is.</summary>
		/// <returns>AxisTypes</returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Y3D;
		}

		/// <summary>
		/// Fixed name, independent of any instance state.
		/// </summary>
		public override string ToString()
		{
			return "Axis3DY";
		}

		#endregion


	}
}
