/*
 * Draws one vertical line in the series' marker line style through the horizontal middle of the
 * legend box, from its top edge to its bottom edge.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconRange.
	/// </summary>
	public class MarkerIconRange : MarkerIconBase
	{
		public MarkerIconRange(LegendObject newLegendObject) : base(newLegendObject)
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

			// graphics reference
			Graphics g = e.Graphics;

			// X value for vertical line
			int nLineX  = x + w/2; 

			Line l = legendObject.GetSeries().MarkerLine;

			l.PaintLine( e, new Point( nLineX , y ), new Point( nLineX, bottomEdge ) );
		}
	}
}
