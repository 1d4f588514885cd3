/*
 * Draws a four-column 100-percent bar glyph. Each column is outlined over the full box height in
 * the series' primary marker color. The marker fill then covers the top part of the column,
 * leaving the bottom share that shows the value empty.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarPercent.
	/// </summary>
	public class MarkerIconBarPercent : MarkerIconBase
	{
		public MarkerIconBarPercent(LegendObject newLegendObject) : base(newLegendObject)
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
			PointF pPnt = new PointF(0, 0);
			SizeF fSize = new SizeF(0, 0);

			// Columns are (w-3)/4 wide so that three one-pixel gaps fit, and each column moves
			// right by width+space.
			int width = (w-3)/4;
			int halfH = h/2;
			int thirdH = h/3;
			int fourthH = h/4;
			int partH = h/10;

			// With smoothing off, the one-pixel outline falls on whole pixels instead of blending
			// across two. The saved mode is restored at the end because this Graphics is shared
			// with the rest of the paint.
			SmoothingMode oldmode=e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode=SmoothingMode.None;

			Color markerColor = legendObject.GetSeries().GetMarkersPrimaryColor();
			using(Pen emptycolor = new Pen(markerColor, 1f)) 
			{
				pPnt.X = x;
				pPnt.Y = bottomEdge - halfH;
				fSize.Width = width;
				fSize.Height = halfH;
				// The outline width is reduced by one because DrawRectangle covers width+1 pixels.
				// The fill height is the complement of the share, so h=20 leaves the bottom 10
				// empty and fills the top 10.
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, y, fSize.Width-1, h );
				pPnt.Y = y;
				fSize.Height = h - fSize.Height;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
			
				pPnt.X = x + width + space;
				pPnt.Y = bottomEdge - thirdH;
				fSize.Width = width;
				fSize.Height = thirdH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, y, fSize.Width-1, h );
				pPnt.Y = y;
				fSize.Height = h - fSize.Height;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
				
				// With h=20 the empty bottom shares are 10, 6, 14 and 5 pixels, and the fills
				// above them are 10, 14, 6 and 15.
				pPnt.X = x + 2*(width + space);
				pPnt.Y = bottomEdge - 7*partH;
				fSize.Width = width;
				fSize.Height = 7*partH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, y, fSize.Width-1, h );
				pPnt.Y = y;
				fSize.Height = h - fSize.Height;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);

				pPnt.X = x + 3*(width + space);
				pPnt.Y = bottomEdge - fourthH;
				fSize.Width = width;
				fSize.Height = fourthH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, y, fSize.Width-1, h );
				pPnt.Y = y;
				fSize.Height = h - fSize.Height;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
			}

			e.Graphics.SmoothingMode=oldmode;
		}
	}
}
