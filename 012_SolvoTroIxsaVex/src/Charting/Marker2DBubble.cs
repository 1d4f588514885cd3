/*
 * Bubble marker for one data point, painted as an ellipse inside bubbleRect. The data point's own
 * fill is used when one is set, otherwise the series fill, with an optional outline. Hit testing
 * asks bubblePath, which must be set before a visible point is tested. The image map writes a
 * circle area built from bubbleRect truncated to whole pixels.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Web;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Marker2DBubble : MarkerBase
	{
		private RectangleF bubbleRect;
		private float bubbleRadius;
		private GraphicsPath bubblePath;

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				if(this.seriesDrawing.IsDataPointVisible(this.DataPoint))
				{
					if(this.seriesDrawing.GetDataPointMarkerFillSpecified(DataPoint))
					{
						this.seriesDrawing.GetDataPointMarkerFill(DataPoint).FillEllipse(e,this.bubbleRect);
					}
					else
					{
						this.seriesDrawing.MarkerFill.FillEllipse(e,this.bubbleRect);
					}
					if(seriesDrawing.MarkerOutlineEnabled)
					{
						seriesDrawing.MarkerOutline.PaintCircle(e,this.bubbleRect);
					}
				}
							
			}
			catch(Exception)
			{
			}
		}
		public override bool IsPointInObject(Point p)
		{
			bool ret = false;
			if(seriesDrawing.IsDataPointVisible(this.DataPoint))
			{
				ret = this.bubblePath.IsVisible(p);
			}
			return ret;
		}

		public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
		{
			Rectangle rect = new Rectangle((int)bubbleRect.X, (int)bubbleRect.Y, (int)bubbleRect.Width, (int)bubbleRect.Height);
			WriteImageMapCircle(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
		}
	}
}
