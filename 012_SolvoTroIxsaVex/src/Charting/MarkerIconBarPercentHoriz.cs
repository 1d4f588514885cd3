/*
 * Draws a three-row 100-percent horizontal-bar glyph. Each row is outlined across the full width
 * in the series' primary marker color. The marker fill covers the part to the right of the row's
 * share, and the previous smoothing mode is restored at the end.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarPercentHoriz.
	/// </summary>
	public class MarkerIconBarPercentHoriz : MarkerIconBase
	{
		public MarkerIconBarPercentHoriz(LegendObject newLegendObject) : base(newLegendObject)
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

			int height = (h-2)/3;
			int halfW = w/2;
			int thirdW = w/3;
			int quarterW = w/4;
			int partW = w/10;

			SmoothingMode oldmode=e.Graphics.SmoothingMode;
			// Smoothing is turned off so that the one-pixel outlines land on whole pixels.
			e.Graphics.SmoothingMode=SmoothingMode.None;

			Color markerColor = legendObject.GetSeries().GetMarkersPrimaryColor();
			using(Pen emptycolor = new Pen(markerColor, 1f)) 
			{
				fPnt.X = x;
				fPnt.Y = y;
				fSize.Width = halfW;
				fSize.Height = height;
				// The height is reduced by one because DrawRectangle covers height+1 pixels. The
				// fill then starts where the share ends and runs to the right edge.
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, w, fSize.Height-1 );
				fPnt.X = x + halfW;
				fSize.Width = w - fSize.Width;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
			
	
				fPnt.X = x;
				fPnt.Y = y + (height+space);
				fSize.Width = thirdW;
				fSize.Height = height;
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, w, fSize.Height-1 );
				fPnt.X = x + thirdW;
				fSize.Width = w - fSize.Width;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
				
	
				// With w=20 the empty shares are 10, 6 and 14 pixels, and the fills are 10, 14 and
				// 6.
				fPnt.X = x;
				fPnt.Y = y + 2*(height+space);
				fSize.Width = 7*partW;
				fSize.Height = height;
				e.Graphics.DrawRectangle( emptycolor, fPnt.X, fPnt.Y, w, fSize.Height-1 );
				fPnt.X = x + 7*partW;
				fSize.Width = w - fSize.Width;
				legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
			}

			e.Graphics.SmoothingMode=oldmode;
		}
	}
}
