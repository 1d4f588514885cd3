/*
 * Draws a four-column stacked-bar glyph. In each column a lower segment is outlined in the series'
 * primary marker color, and a second segment painted with the marker fill sits above it. Smoothing
 * is off while drawing so the one-pixel outlines stay crisp, and the previous mode is restored at
 * the end.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarStacked.
	/// </summary>
	public class MarkerIconBarStacked : MarkerIconBase
	{
		public MarkerIconBarStacked(LegendObject newLegendObject) : base(newLegendObject)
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

			// The column width leaves 3 pixels for three one-pixel gaps. Heights are halves,
			// thirds, quarters or tenths of h, so h=20 gives 10, 6, 5 and 2.
			int width = (w-3)/4;
			int halfH = h/2;
			int thirdH = h/3;
			int fourthH = h/4;
			int partH = h/10;

			SmoothingMode oldmode=e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode=SmoothingMode.None;

			Color markerColor = legendObject.GetSeries().GetMarkersPrimaryColor();
			using(Pen emptycolor = new Pen(markerColor, 1f)) 
			{
				pPnt.X = x;
				pPnt.Y = bottomEdge - halfH;
				fSize.Width = width;
				fSize.Height = halfH;
				// The outline is one pixel narrower than the fill because DrawRectangle covers
				// width+1 pixels.
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, pPnt.Y, fSize.Width-1, fSize.Height );
				pPnt.X = x;
				pPnt.Y = y + fourthH;
				fSize.Height = fourthH;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
			
				pPnt.X = width + space + 3;
				pPnt.Y = bottomEdge - thirdH;
				fSize.Width = width;
				fSize.Height = thirdH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, pPnt.Y, fSize.Width-1, fSize.Height );
				pPnt.Y = bottomEdge - 2*thirdH;
				fSize.Height = thirdH;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
				
				// With h=20 the four outlines cover y+10..y+20, y+14..y+20, y+6..y+20 and
				// y+15..y+20. The fills cover y+5..y+10, y+8..y+14, y..y+6 and y+9..y+15.
				pPnt.X = 2*(width + space) + 3;
				pPnt.Y = y + 3*partH;
				fSize.Width = width;
				fSize.Height = 7*partH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, pPnt.Y, fSize.Width-1, fSize.Height );
				pPnt.Y = y;
				fSize.Width = width;
				fSize.Height = 3*partH;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);

				pPnt.X = 3*(width + space) + 3;
				pPnt.Y = bottomEdge - fourthH;
				fSize.Width = width;
				fSize.Height = fourthH;
				e.Graphics.DrawRectangle( emptycolor, pPnt.X, pPnt.Y, fSize.Width-1, fSize.Height );
				pPnt.Y = bottomEdge - fourthH - thirdH;
				fSize.Width = width;
				fSize.Height = thirdH;
				legendObject.GetSeries().MarkerFill.FillRect(e, pPnt, fSize);
			}

			e.Graphics.SmoothingMode=oldmode;
		}
	}
}
