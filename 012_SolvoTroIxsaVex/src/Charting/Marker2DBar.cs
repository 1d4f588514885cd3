/*
 * Bar marker for one data point, kept as the rectangle rectBar, which drives painting, hit testing
 * and the image-map area. Labels and the symbol share one anchor picked from the label position,
 * and MarkerBase.PaintLabels later shifts labels from it by the label gap.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Collections;
using System.Web;

namespace SolvoTro.IxsaVex.Charting
{
	public class Marker2DBar:MarkerBase
	{

		internal RectangleF rectBar;

		public Marker2DBar(Grid grid,
			SeriesDrawing wrapper,
			int dataPointIndex,
			PointF p,
			RectangleF rect,
			TextPainter.LabelPosition pos,
			ArrayList markerLabelData) 
			: base(grid,wrapper,dataPointIndex,p,pos,markerLabelData) 
		{
			this.rectBar = rect;
		}

		/// <summary>
		/// Top and Bottom anchor at the bar's horizontal center and the data point's Y. Left and
		/// Right anchor at the data point's X and the bar's vertical center, e.g. bar (10,50,20,40)
		/// with Right gives Y 70. A position not listed leaves (0,0), which PaintTheSymbolAt treats
		/// as empty and skips.
		/// </summary>
		protected override PointF GetMarkerLabelPoint()
		{
			PointF p = new PointF();

			switch(this.labelPos)
			{
				case TextPainter.LabelPosition.Top:
					p.X = this.rectBar.X + this.rectBar.Width/2;
					p.Y = this.Point.Y;
					break;
			
				case TextPainter.LabelPosition.Bottom:
					p.X = this.rectBar.X + this.rectBar.Width/2;
					p.Y = this.Point.Y;
					break;
			
				case TextPainter.LabelPosition.Left:
					p.X = this.Point.X;
					p.Y = this.rectBar.Y + this.rectBar.Height/2;
					break;
			
				case TextPainter.LabelPosition.Right:
					p.X = this.Point.X;
					p.Y = this.rectBar.Y + this.rectBar.Height/2;
					break;
			
				case TextPainter.LabelPosition.Center:
					p.X = rectBar.X + rectBar.Width / 2;
					p.Y = rectBar.Y + rectBar.Height / 2;
					break;
			}

			return p;
		}

		/// <summary>
		/// The symbol is centered on the label anchor instead of the raw data point.
		/// </summary>
		public override PointF GetSymbolPoint()
		{
			return this.GetMarkerLabelPoint();
		}

		public override void Paint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			// Smoothing is switched off for the rectangle and restored after the try block, so it
			// is reset even when painting throws; the exception itself is discarded and the bar
			// stays unpainted.
			SmoothingMode sMode = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.None;
			try
			{
				if(seriesDrawing.IsDataPointVisible(this.DataPoint))
				{
					// A fill set for this data point wins over the series-wide MarkerFill.
					if(seriesDrawing.GetDataPointMarkerFillSpecified(DataPoint))
					{
						seriesDrawing.GetDataPointMarkerFill(DataPoint).FillRect(e,this.rectBar.Location,this.rectBar.Size);
					}
					else
					{
						seriesDrawing.MarkerFill.FillRect(e,this.rectBar.Location,this.rectBar.Size);
					}
					if(seriesDrawing.MarkerOutlineEnabled)
					{
						seriesDrawing.MarkerOutline.PaintRect(e,this.rectBar);
					}
				}
			}
			catch(Exception)
			{
			}
			g.SmoothingMode = sMode;
		}

		public override bool IsPointInObject(Point p)
		{
			bool ret = false;

			if(seriesDrawing.IsDataPointVisible(this.DataPoint))
			{
				ret = rectBar.Contains(p);
			}
			return ret;
		}

		protected override bool ErrorBarsSupported()
		{
			return true;
		}

		// Override the defaultbehavior for the bar marker
		public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
		{
			// The float rectangle is truncated to whole pixels, e.g. X 10.7 and width 20.9 become
			// 10 and 20.
			Rectangle rect = new Rectangle((int)rectBar.X, (int)rectBar.Y, (int)rectBar.Width, (int)rectBar.Height);
			WriteImageMapRect(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
		}

		// Override the defaultbehavior for the bar marker
		public override string WriteImageMapString()
		{
			Rectangle rect = new Rectangle((int)rectBar.X, (int)rectBar.Y, (int)rectBar.Width, (int)rectBar.Height);
			return WriteImageMapRectString(this.grid, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
		}

	}
}
