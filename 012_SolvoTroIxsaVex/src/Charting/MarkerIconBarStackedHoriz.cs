/*
 * Draws a three-row stacked horizontal-bar glyph. Each row has a left segment outlined in the
 * series' primary marker color, and a marker-filled segment continues right from where the outline
 * ends. Smoothing is off while drawing and the previous mode is restored afterward.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarStackedHoriz.
	/// </summary>
	public class MarkerIconBarStackedHoriz : MarkerIconBase
	{
		public MarkerIconBarStackedHoriz(LegendObject newLegendObject) : base(newLegendObject)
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

			// Rows are (h-2)/3 high with one-pixel gaps between them. Segment lengths are halves,
			// thirds, quarters or tenths of w.
			int height = (h-2)/3;
			int halfW = w/2;
			int thirdW = w/3;
			int quarterW = w/4;
			int partW = w/10;

			SmoothingMode oldmode=e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode=SmoothingMode.None;

			Color markerColor = legendObject.GetSeries().GetMarkersPrimaryColor();
			using(Pen emptycolor = new Pen(markerColor, 1f)) 
			{
				// With w=20 the rows are outlined over 10, 6 and 6 pixels and filled over the next
				// 5, 10 and 10, so they reach x+15, x+16 and x+16.
				fPnt.X = x;
				fPnt.Y = y;
				fSize.Width = halfW;
				fSize.Height = height;
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, fSize.Width, fSize.Height-1 );
				fPnt.X = x + halfW;
				fSize.Width = quarterW;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

				fPnt.X = x;
				fPnt.Y = y + (height+space);
				fSize.Width = thirdW;
				fSize.Height = height;
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, fSize.Width, fSize.Height-1 );
				fPnt.X = x + thirdW;
				fSize.Width = halfW;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

				fPnt.X = x;
				fPnt.Y = y + 2*(height+space);
				fSize.Width = 3*partW;
				fSize.Height = height;
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, fSize.Width, fSize.Height-1 );
				fPnt.X = x + 3*partW;
				fSize.Width = 5*partW;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
			}

			e.Graphics.SmoothingMode=oldmode;
		}
	}
}
