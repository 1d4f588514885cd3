/*
 * Draws one series data point as stratum faces. Fills use the point's marker fill. Outlines use
 * the series outline when it is enabled; otherwise they are a 1-pixel line in the point's color,
 * drawn for solid fills only. Every face except the front is drawn shaded, and subclasses change
 * that through IsSurfaceShaded. Exceptions while painting are swallowed, so a failing face is left
 * undrawn. The image map gets a polygon area for the given points.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The 3D Surface Chart Stratum
	/// 
	/// A stratum will be drawn on the chart according to the tangent of the of the gird on
	/// the y-axis.
	/// </summary>
	public class Marker3DStratum	: Marker3DFig, IRect3DRender {

		public Marker3DStratum(SeriesDrawing seriesDrawing, int dataPoint)
			: base (seriesDrawing, dataPoint) {
		}


		public virtual void RenderSurfaceFill( Graphics g, PointF[] points, Surface surface, Side side ) {
			try {
				Background bkgnd = this.SeriesDrawing.GetDataPointMarkerFill(this.DataPoint  );
				// The smoothing mode is saved and restored around the fill, so solid fills are
				// drawn without anti-aliasing.
				System.Drawing.Drawing2D.SmoothingMode smoothMode = g.SmoothingMode;
				if (bkgnd.BackgroundType == BackgroundType.Solid)
					g.SmoothingMode = SmoothingMode.None;

				bkgnd.FillPolygon( g, points, this.IsSurfaceShaded(surface, side));
				g.SmoothingMode = smoothMode;
			} catch (Exception) {}
		}
		public virtual void RenderSurfaceLines( Graphics g, PointF[] points, Surface surface, Side side ) {
			try {
				if (this.SeriesDrawing.MarkerOutlineEnabled) {
					this.SeriesDrawing.MarkerOutline.PaintPolygon( g, points );
				}
				else {
					Background bkgnd = this.SeriesDrawing.GetDataPointMarkerFill(this.DataPoint  );
					if (bkgnd.BackgroundType == BackgroundType.Solid) {
						Color marker = this.SeriesDrawing.GetDataPointColor(this.DataPoint  , this.IsSurfaceShaded(surface, side));
						Line edge = new Line(marker, 1);
						edge.PaintPolygon( g, points );
					}
				}
			} catch (Exception) {}
		}

		protected virtual bool IsSurfaceShaded( Surface surface, Side side ) {
			bool carry = ((surface == Surface.Front ? false : true));
			return carry;
		}

		// emit to stream the HTML Map definition
		public virtual void WriteImageMap (object appContext, PointF[] points) {
			ImageMapContext imageMapContext = (ImageMapContext) appContext;
			imageMapContext.VisualGridObj3D.WriteImageMapPoly( imageMapContext.Grid, imageMapContext.Output, points, this.GetUrl(), this.GetLabel(imageMapContext  ), this.GetExtraString() );
		}
	}
}
