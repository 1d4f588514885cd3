using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Tells the control hosting the chart which part of it to repaint.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartChangedEventArgs : EventArgs
	{
		internal bool propInvalidate = false;
		internal Rectangle propInvalidateRect = Rectangle.Empty;

		public bool Invalidate { get{return propInvalidate;} set{propInvalidate = value;} }
		public Rectangle InvalidateRect { get{return propInvalidateRect;} set{propInvalidateRect = value;} }
	}
}
