/*
 * Draws one diagonal line in the series' marker line style across the legend box, from its
 * top-left corner to the opposite corner.
 */
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconLine.
	/// </summary>
	public class MarkerIconLine : MarkerIconBase
	{
		public MarkerIconLine(LegendObject newLegendObject) : base(newLegendObject)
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

			// graphics reference
			Graphics g = e.Graphics;

			// Lines color
			Line l = legendObject.GetSeries().MarkerLine;

			// Adding the Size to the Point offsets both coordinates, so a box at (2,3) sized 16x8
			// ends the line at (18,11).
			l.PaintLine( e, boxLocation, boxLocation + boxSize );
		}
	}
}
