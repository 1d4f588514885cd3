/*
 * Draws a candlestick glyph with the series' marker line. A body rectangle covers the middle half
 * of the legend box, and two wicks on its vertical centre line reach the top and bottom edges.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconCandlestick..
	/// </summary>
	public class MarkerIconCandleStick : MarkerIconBase
	{
		public MarkerIconCandleStick(LegendObject newLegendObject) : base(newLegendObject)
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
			int nLineY  = x + w/2; 

			// Lines color
			Line l = legendObject.GetSeries().MarkerLine;

			// The body is w/2 by h/2 and starts a quarter of the way in, so w=h=16 gives a body
			// from (x+4,y+4) to (x+12,y+12) with a 4-pixel wick above and below it.
			l.PaintRect( e, new Rectangle( x+w/4, y+h/4, w/2, h/2 ) );
			l.PaintLine( e, new Point( nLineY , y+h/4 ), new Point( nLineY, y ) );
			l.PaintLine( e, new Point( nLineY , bottomEdge-h/4 ), new Point( nLineY, bottomEdge ) );
		}
	}
}
