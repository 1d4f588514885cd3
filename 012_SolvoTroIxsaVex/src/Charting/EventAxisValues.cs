using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The axis values under the mouse, filled in by Grid.GetAxisValues for the active axes; the
	/// values of inactive axes stay NaN.
	/// </summary>
	[CLSCompliant(true)]
	public class EventAxisValues
	{
		internal double propXValue = double.NaN;
		internal double propYValue = double.NaN;
		internal double propAngValue = double.NaN;
		internal double propRadValue = double.NaN;

		public double XValue { get{return propXValue;} set{propXValue = value;} }
		public double YValue { get{return propYValue;} set{propYValue = value;} }
		public double AngValue { get{return propAngValue;} set{propAngValue = value;} }
		public double RadValue { get{return propRadValue;} set{propRadValue = value;} }
	}
}
