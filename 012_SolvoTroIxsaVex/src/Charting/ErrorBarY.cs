/*
 * Error bar that takes its values and axis choice from the Y component of a series, using the
 * Y-prime mapping flag when painting.
 */
using System.Windows.Forms;
using System.ComponentModel.Design.Serialization;
using SolvoTro.IxsaVex.SeriesData;


namespace SolvoTro.IxsaVex.Charting

{
	/// <summary>
	/// Designates an error bar object
	/// </summary>
	/// 
	public class ErrorBarY : ErrorBar		{
		public ErrorBarY()		: base() {}

		public ErrorBarY(Axis2DLinear axis, Axis2DLinear primeAxis)
			: base (axis, primeAxis) {}

		protected override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Y;
		}

	}
}
