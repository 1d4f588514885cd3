using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Property event arguments.
	/// </summary>
	public class PropertyEventArgs:EventArgs
	{
		/// <remarks>
		/// Internal constructor. Allows default invalidation to work.
		/// </remarks>
		public PropertyEventArgs()
		{
		}
		/// <summary>
		/// Defaults to true, so a handler that changes nothing still gets the normal invalidation.
		/// </summary>
		internal bool propInvalidate = true;
		internal bool propInvalidateChart = false;
		/// <summary>
		/// As a struct field this starts as Rectangle.Empty, so no extra rectangle is invalidated
		/// unless a handler sets one.
		/// </summary>
		internal Rectangle propInvalidateRect;
		/// <summary>
		/// Off by default; a handler has to ask for a layout recalculation.
		/// </summary>
		internal bool propRecalcLayout = false;
		
		/// <summary>
		/// Specifies if invalidation is to be performed.
		/// </summary>
		public bool Invalidate
		{
			get { return propInvalidate; }
			set { propInvalidate = value; }
		}

		/// <summary>
		/// Specifies if we should invalidate the chart on a call to Invalidate.
		/// </summary>
		public bool InvalidateChart
		{
			get { return propInvalidateChart; }
			set { propInvalidateChart = value; }
		}

		/// <summary>
		/// Specifies the rectangle to invalidate.
		/// If this is a non-zero rectangle, this causes invalidation to occur
		/// with the specified rectangle. This occurs after the normal validation
		/// calls like Axis.Invalidate, and RecalcLayout.
		/// </summary>
		public Rectangle InvalidateRect
		{
			get { return propInvalidateRect; }
			set { propInvalidateRect = value; }
		}

		/// <summary>
		/// Specifies if recalculation of the chart's layout is to be performed.
		/// </summary>
		public bool RecalcLayout
		{
			get { return propRecalcLayout; }
			set { propRecalcLayout = value; }
		}
	}
}
