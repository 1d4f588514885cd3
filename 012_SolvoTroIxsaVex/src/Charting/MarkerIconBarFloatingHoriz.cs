/*
 * Draws a three-row floating horizontal-bar glyph in the legend's marker box with the series'
 * marker fill. Each row starts at a different distance from the left edge.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarFloatingHoriz.
	/// </summary>
	public class MarkerIconBarFloatingHoriz : MarkerIconBase
	{
		public MarkerIconBarFloatingHoriz(LegendObject newLegendObject) : base(newLegendObject)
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
			int space = 1;
			PointF fPnt = new PointF(0, 0);
			SizeF fSize = new SizeF(0, 0);

			// The row height leaves two pixels for the one-pixel gaps between the three rows, so
			// h=14 gives rows 4 high at y, y+5 and y+10. Starts and lengths are in tenths of the
			// width.
			int height = (h-2)/3;
			int partW = w/10;

			fPnt.X = x + 4*partW;
			fPnt.Y = y;
			fSize.Height = height;
			fSize.Width = 4*partW;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			fPnt.X = x + 2*partW;
			fPnt.Y = y + (height+space);
			fSize.Width = 8*partW;
			fSize.Height = height;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
				
	
			// With w=20 the rows cover x+8..x+16, x+4..x+20 and x+2..x+8.
			fPnt.X = x + 1*partW;
			fPnt.Y = y + 2*(height+space);
			fSize.Width = 3*partW;
			fSize.Height = height;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
		}
	}
}
