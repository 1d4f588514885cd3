using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The cooperative version of the 3D Surface Chart Stratum
	/// 
	/// A stratum will be drawn on the chart according to the tangent of the of the gird on
	/// the y-axis.
	/// </summary>
	public class Marker3DStratumCoop	: Marker3DStratum, IRect3DRenderCoop {

		// constructor
		public Marker3DStratumCoop (SeriesDrawing seriesDrawing, int dataPoint )
			: base (seriesDrawing, dataPoint) {
		}

		// The coop stratum do not go through the flow 
		// do not address it here...
		public override void RenderSurfaceFill( Graphics g, PointF[] points, Surface surface, Side side ) {

		}
		// this is the coop version, passes the rect bounding of the whole
		// polyfig, and renders its url in the context of the polyfig
		public virtual void RenderSurfaceFill(Graphics g, ref RectangleF rectBounding, PointF[] points, Surface surface, Side side) {
			// The coop fill takes the bounding rectangle of the whole polyfig, so the fill is laid
			// out over the whole figure rather than per face. Smoothing is always off here,
			// whatever the fill type.
			try {
				Background bkgnd = this.SeriesDrawing.GetDataPointMarkerFill(this.DataPoint  );
				System.Drawing.Drawing2D.SmoothingMode smoothMode = g.SmoothingMode;
				g.SmoothingMode = SmoothingMode.None;

				bkgnd.FillPolygon( g, points, this.IsSurfaceShaded(surface, side), ref rectBounding);
				g.SmoothingMode = smoothMode;
			} catch (Exception) {}
		}
	}
}
