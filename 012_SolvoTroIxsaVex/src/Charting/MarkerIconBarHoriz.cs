/*
 * Draws a three-row horizontal-bar glyph in the legend's marker box with the series' marker fill,
 * every row starting at the left edge.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarHoriz.
	/// </summary>
	public class MarkerIconBarHoriz : MarkerIconBase
	{
		public MarkerIconBarHoriz(LegendObject newLegendObject) : base(newLegendObject)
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
			// h=14 gives rows 4 high at y, y+5 and y+10.
			int height = (h-2)/3;
			int halfW = w/2;
			int quarterW = w/4;

			fPnt.X = x;
			fPnt.Y = y;
			fSize.Width = halfW;
			fSize.Height = height;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			fPnt.X = x;
			fPnt.Y = y + (height+space);
			fSize.Width = quarterW;
			fSize.Height = height;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
				
	
			// The bottom row is three quarter-widths long, so w=18 gives rows of 9, 4 and 12
			// pixels rather than 13.
			fPnt.X = x;
			fPnt.Y = y + 2*(height+space);
			fSize.Width = quarterW*3;
			fSize.Height = height;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
		}
	}
}
