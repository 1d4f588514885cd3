namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel ;
	using System.Drawing ;

	/// <summary>
	/// AxisXPrime is a secondary X axis for linear cartesian charts.
	/// </summary>
	public class AxisXPrime : AxisX
	{
		/// <summary>Location of the axis in relation to the chart.  Top by default.</summary>
		[Description("Determines where and how the axis will display on the chart.")]
		[DefaultValue(AxisPositionType.Top)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override AxisPositionType AxisPosition
		{
			// This override only changes the designer default to Top and hides the property from
			// designer serialization. Behaviour is the base class's.
			get
			{
				return base.AxisPosition ;
			}
			set
			{
				base.AxisPosition = value ;
			}
		}
		/// <summary>
		/// Axis XPrime constructor.
		/// </summary>
		public AxisXPrime()
		{
			// Far vertical alignment places labels on the far side of an axis at the top of the
			// chart. This is the mirror of AxisX's Near.
			LabelProperties.HorizontalAlignment  = StringAlignment.Center ;
			LabelProperties.VerticalAlignment =	StringAlignment.Far ;
			this.AxisPosition = AxisPositionType.Top ;
		}
		/// <summary>
		/// Used to inform the Axis to pay attenion to the given IDataAttributes object.
		/// This is an ACCEPT -- REJECT in that it assumes all are rejected except the one that it needs.
		/// </summary>
		/// <param name="seriesDrawing">The seriesDrawing being tested</param>
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			// Only series explicitly flagged for XPrime belong here, the complement of AxisX.
			return seriesDrawing.MapToXPrime ;
		}
		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.X ;
		}
		/// <summary>
		/// Gets the Axis Type
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.XPrime ;
		}
		/// <summary>
		/// To string method
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "AxisXPrime";
		}

	}
}
