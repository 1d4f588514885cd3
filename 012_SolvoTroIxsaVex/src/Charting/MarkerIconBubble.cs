using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBubble.
	/// </summary>
	public class MarkerIconBubble : MarkerIconBase
	{
		public MarkerIconBubble(LegendObject newLegendObject) : base(newLegendObject)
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

			// find the edge
			float min = Math.Min( w, h );

			// create a box that will bound the ellipse
			SizeF boxsize = new SizeF( min, min );

			// adjust the X and Y components to center the box in the legend box
			RectangleF r = new RectangleF( new PointF( x + (w - min) / 2, y + (h - min) / 2 ), boxsize );

			using( GraphicsPath gp = new GraphicsPath() )
			{
				gp.AddEllipse( r );
				legendObject.GetSeries().MarkerFill.FillEllipse( e, r );
			}
		}
	}
}
