/*
 * Fills the whole legend marker box with the series' marker fill as a single rectangle, reading
 * the box location and size again on each paint.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconSurface.
	/// </summary>
	public class MarkerIconSurface : MarkerIconBase
	{
		public MarkerIconSurface(LegendObject newLegendObject) : base(newLegendObject)
		{
		}

		public override void Paint(PaintEventArgs e)
		{
			Size boxSize = legendObject.GetLegend().BoxSize;
			Point boxLocation = legendObject.GetLegend().boxLocation;
			int x = boxLocation.X; 
			int y = boxLocation.Y;
			int rightEdge = boxLocation.X + boxSize.Width;
			int bottomEdge = boxLocation.Y + boxSize.Height;
			int w = boxSize.Width;
			int h = boxSize.Height;

			// No gaps or fractions are used here: the rectangle is exactly w by h at the box
			// origin.
			RectangleF r = new RectangleF( new PointF( x, y ), new SizeF( w, h ) );
 
			legendObject.GetSeries().MarkerFill.FillRect(e, r );
		}
	}
}
