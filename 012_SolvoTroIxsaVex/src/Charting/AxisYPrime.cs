namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel ;
	using System.Drawing ;

	/// <summary>
	/// AxisYPrime is a secondary Y axis for linear cartesian charts.
	/// </summary>
	public class AxisYPrime : AxisY
	{
		/// <summary>Location of the axis in relation to the chart.  Right by default.</summary>
		[Description("Determines where and how the axis will display on the chart.")]
		[DefaultValue(AxisPositionType.Right)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override AxisPositionType AxisPosition
		{
			// This override only changes the designer default to Right and hides the property from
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
		/// Axis YPrime constructor.
		/// </summary>
		public AxisYPrime()
		{
			// Near horizontal alignment places labels on the near side of a right-hand axis. This
			// mirrors AxisY.
			LabelProperties.HorizontalAlignment  =	StringAlignment.Near ;
			LabelProperties.VerticalAlignment =	StringAlignment.Center ;
			this.AxisPosition = AxisPositionType.Right ;
		}
		/// <summary>
		/// Used to inform the Axis to pay attenion to the given IDataAttributes object.
		/// This is an ACCEPT -- REJECT in that it assumes all are rejected except the one that it needs.
		/// </summary>
		/// <param name="seriesDrawing">The seriesDrawing being tested</param>
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			// Only series explicitly flagged for YPrime belong here, the complement of AxisY.
			return seriesDrawing.MapToYPrime ;
		}
		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y ;
		}
		/// <summary>
		/// Gets the Axis Type
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.YPrime ;
		}
		/// <summary>
		/// To string method
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "AxisYPrime";
		}
	}
}
