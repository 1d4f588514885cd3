/*
 * Draws a four-column bar glyph inside the legend's marker box, filling every column with the
 * series' marker fill. Paint reads the box position and size from the legend on each call, so the
 * glyph follows any change to them.
 */
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBar..
	/// </summary>
	public class MarkerIconBar : MarkerIconBase
	{
		public MarkerIconBar(LegendObject newLegendObject) : base(newLegendObject)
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
			PointF fPnt = new PointF(0, 0);
			SizeF fSize = new SizeF(0, 0);

			fPnt.X = x;
			fPnt.Y = bottomEdge - h/4 ;
			fSize.Width = w/4;
			fSize.Height = h/4;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			fPnt.X = x + w/4;
			fPnt.Y = bottomEdge - h/2 ;
			fSize.Width = w/4;
			fSize.Height = h/2;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			// The third column's height is measured back from the bottom edge, so it ends exactly
			// on that edge even when h is not a multiple of 4; h=18 gives a top of y+4 and a
			// height of 14.
			fPnt.X = x + w/2;
			fPnt.Y = y + h/4 ;
			fSize.Width = w/4;
			fSize.Height = bottomEdge - (y + h/4);
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);

			// The last column is placed from the right edge, so it sits flush right; w=16 puts the
			// columns at x, x+4, x+8 and x+12.
			fPnt.X = rightEdge - w/4;
			fPnt.Y = bottomEdge - h/2 ;
			fSize.Width = w/4;
			fSize.Height = h/2;
			legendObject.GetSeries().MarkerFill.FillRect(e, fPnt, fSize);
		}
	}
}
