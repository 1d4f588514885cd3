/*
 * Draws a four-column floating-bar glyph in the legend's marker box with the series' marker fill.
 * Each column spans its own band above the bottom edge instead of standing on it.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBarFloating.
	/// </summary>
	public class MarkerIconBarFloating : MarkerIconBase
	{
		public MarkerIconBarFloating(LegendObject newLegendObject) : base(newLegendObject)
		{
		}

		/// <summary>
		/// Paint method...
		/// </summary>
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

			// The column width leaves 3 pixels for three one-pixel gaps, so w=19 gives 4. Heights
			// and offsets are counted in tenths of the box height, so h=20 gives partW=2.
			int width = (w-3)/4;
			int partW = h/10;

			// The first column spans from 7 to 4 tenths above the bottom edge. The later columns
			// span 5 to 0, 10 to 3 and 6 to 2 tenths.
			fPnt.X = x;
			fPnt.Y = bottomEdge - 7*partW;
			fSize.Width = width;
			fSize.Height = 3*partW;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			fPnt.X = (width+space) + 2;
			fPnt.Y = bottomEdge - 5*partW;
			fSize.Width = width;
			fSize.Height = 5*partW;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
				
	
			fPnt.X = 2*(width+space) + 1;
			fPnt.Y = bottomEdge - 10*partW;
			fSize.Width = width;
			fSize.Height = 7*partW;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			fPnt.X = 3*(width+space) + 1;
			fPnt.Y = bottomEdge - 6*partW;
			fSize.Width = width;
			fSize.Height = 4*partW;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
		}
	}
}
