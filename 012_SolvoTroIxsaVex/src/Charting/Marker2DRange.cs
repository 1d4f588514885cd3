/*
 * Range marker for one data point, painted as a vertical line from low to high with the series
 * MarkerLine; painting errors are discarded.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Web;

namespace SolvoTro.IxsaVex.Charting {
	public class Marker2DRange : MarkerBase
	{
		private PointF pointLow;

		private RectangleF rectHitTest = new RectangleF();

		public Marker2DRange(Grid grid,
			SeriesDrawing wrapper,
			int dataPointIndex,
			PointF high,
			PointF low,
			TextPainter.LabelPosition pos,
			ArrayList markerLabelData) 
			: base(grid, wrapper,dataPointIndex,high,pos,markerLabelData) 
			{
				this.pointLow = low;
				// The hit rectangle is a fixed 10 wide, centered on high.X, and runs from high
				// down to low. For example, high (50,20) and low (50,80) give (45,20,10,60); the
				// image map reuses it truncated to whole pixels.
				this.rectHitTest.X = high.X - 5;
				this.rectHitTest.Y = high.Y;
				this.rectHitTest.Width = 10;
				this.rectHitTest.Height = low.Y - high.Y;
			}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				Line l = seriesDrawing.MarkerLine;
				if(seriesDrawing.IsDataPointVisible(this.DataPoint))
				{
          l.PaintLine(e, this.pointLow, this.Point);
				}
			}
			catch(Exception)
			{
			}
		} 

		public override bool IsPointInObject(Point p)
		{
			bool ret = false;

			// Hidden data points are never hit.
			if(seriesDrawing.IsDataPointVisible(this.DataPoint))
			{
				ret = this.rectHitTest.Contains(p);
			}
			return ret;
		}
    
    // Override the default behavior for the Range marker
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
      Rectangle rect = new Rectangle((int)rectHitTest.X, (int)rectHitTest.Y, (int)rectHitTest.Width, (int)rectHitTest.Height);
      WriteImageMapRect(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
    }
	}
}
