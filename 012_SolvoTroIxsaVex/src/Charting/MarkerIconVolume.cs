/*
 * Draws a row of vertical lines in the series' marker line style, all standing on the bottom edge.
 * Their tops rise over the first three quarters of the lines and fall over the rest.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconVolume.
	/// </summary>
	public class MarkerIconVolume : MarkerIconBase
	{
		public MarkerIconVolume(LegendObject newLegendObject) : base(newLegendObject)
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

			Line l = legendObject.GetSeries().MarkerLine;

			// Lines are thickness+2 apart. The line count is the float w/lineSpace, so the loop
			// runs up to its ceiling: thickness 1 and w=16 give 5.33 and therefore 6 lines, with
			// numTop=4.
			float lineSpace = l.Thickness+2;
			float numLine = w/lineSpace;
			float numTop = numLine*3/4;
			float yUp = bottomEdge - h/4;
			float dYup = (yUp-bottomEdge)/numTop-1;
			float dYdn;

			for(int i=0; i < numLine ; i++) {
				if ( i < numTop ) {
					l.PaintLine( e, new PointF( x+i*(lineSpace), y+h ), new PointF( x+i*(lineSpace), yUp+i*dYup ));
				} else {
					dYdn = dYup * 2;
					l.PaintLine( e, new PointF( x+i*(lineSpace), y+h ), new PointF( x+i*(lineSpace), yUp+i*dYup-(i-numTop)*dYdn));
				}
			}
		}
	}
}
