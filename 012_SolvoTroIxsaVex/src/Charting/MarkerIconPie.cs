/*
 * Draws a pie-slice glyph for one data point of a series. The constructor picks the slice fill
 * once: the data point's own marker fill when one is specified, otherwise a default color. Paint
 * then fills a pie with it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconPie.
	/// </summary>
	public class MarkerIconPie : MarkerIconBase
	{
		private Background sliceFill = null;


		public MarkerIconPie(LegendObject newLegendObject) : base(newLegendObject)
		{
			int dpIndex = legendObject.GetDataPointIndex();

			// make sure there is a specified background
			if( legendObject.GetSeries().GetDataPointMarkerFillSpecified( dpIndex ) )
			{
				sliceFill = legendObject.GetSeries().GetDataPointMarkerFill(dpIndex);
			}
			else
			{
				// The default color is looked up by the data point index minus one. sliceFill is
				// assigned only in this constructor, so a fill change made later is not seen by
				// this icon.
				Color color = DefaultColors.GetNextColor(dpIndex - 1);
				// give a default color
				sliceFill = new Background( 0, color );
			}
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

			int minSize = Math.Min( w, h );

			// The bounding square is 2*minSize wide and centred on the legend box's top-left
			// corner, so the radius is minSize; w=16, h=12 gives a 24-pixel square starting at
			// (x-12, y-12).
			Rectangle boundBox = new Rectangle( new Point( x - minSize, y - minSize ),
				new Size( minSize * 2, minSize * 2 ) );

			sliceFill.FillPie(e, boundBox, 20, 60);
		}  
	}
}
