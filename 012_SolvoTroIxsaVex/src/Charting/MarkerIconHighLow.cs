/*
 * Draws a glyph with the series' marker line: a vertical bar down the centre, short caps at its
 * top and bottom, and two ticks, one to each side.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconHighLow.
	/// </summary>
	public class MarkerIconHighLow : MarkerIconBase
	{
		public MarkerIconHighLow(LegendObject newLegendObject) : base(newLegendObject)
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
			int nCenter  = x + w/2;
			int nHalfbar = w/6;

			// Lines color
			Line l = legendObject.GetSeries().MarkerLine;
			// The top and bottom are pulled in by half the line thickness plus one so the caps'
			// stroke stays inside the box; thickness 2 moves each by 2 pixels. The ticks at y+h/4
			// and y+h/2 are measured from this moved y.
			y += (int)(l.Thickness/2 + 1);
			bottomEdge -= (int)(l.Thickness/2 + 1);

			l.PaintLine( e, new Point( nCenter, y ), new Point( nCenter, bottomEdge ) );
			l.PaintLine( e, new Point( nCenter - nHalfbar, y ), new Point( nCenter + nHalfbar, y ) );
			l.PaintLine( e, new Point( nCenter - nHalfbar, bottomEdge ), new Point( nCenter + nHalfbar, bottomEdge ) );
			l.PaintLine( e, new Point(nCenter, y+h/4), new Point( nCenter + w/6, y+h/4 ) );
			l.PaintLine( e, new Point( nCenter, y+h/2 ), new Point( nCenter - w/6, y+h/2 ) );
		}
	}
}
