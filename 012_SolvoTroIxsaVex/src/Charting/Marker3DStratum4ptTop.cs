/*
 * Surface-chart stratum whose top face carries the data. The top is filled only when FilledPanels
 * is on, either with a color interpolated between MinColor and MaxColor by scorePercent or with
 * the point's own marker fill. Every other face takes the chart's side-wall fill, and no face is
 * shaded. Outlines are drawn on the side faces always and on the top only when BoundaryLines is
 * on.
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
	/// Summary description for Marker3DStratum4ptTop.
	/// </summary>
	public class Marker3DStratum4ptTop : Marker3DStratum {
		internal SurfaceChart surfaceChartProps = null;
		internal float scorePercent = 0;
		/// <summary>
		/// One Simple-type background is reused across renders. Each scaled fill overwrites its
		/// color and copies the resolved fill's transparency.
		/// </summary>
		internal Background bkgndScaled = new Background();

		public Marker3DStratum4ptTop(SeriesDrawing seriesDrawing, int dataPoint,
						SurfaceChart surfaceChartProps, float scorePercent)
			: base (seriesDrawing, dataPoint) {
			this.surfaceChartProps = surfaceChartProps;
			this.scorePercent = scorePercent;
			bkgndScaled.BackgroundType = BackgroundType.Simple;
		}


		protected override bool IsSurfaceShaded (Surface surface, Side side) {
			return false;
		}

		public override void RenderSurfaceFill( Graphics g, PointF[] points, Surface surface, Side side ) {
			try {
				if (surface == Surface.Top) {
					if (surfaceChartProps.FilledPanels) {
						Background backgroundResolved = base.SeriesDrawing.GetDataPointMarkerFill(this.DataPoint);
						if (surfaceChartProps.ScaledColor) {
							bkgndScaled.Color = DefaultColors.GetIncrementalColor(surfaceChartProps.MinColor,
												surfaceChartProps.MaxColor, scorePercent);
							bkgndScaled.Transparency = backgroundResolved.Transparency;
							bkgndScaled.FillPolygon(g, points, this.IsSurfaceShaded(surface, side));
						}
						else
							backgroundResolved.FillPolygon(g, points, this.IsSurfaceShaded(surface, side));
					}
				} else 
					surfaceChartProps.SideWallsFill.FillPolygon( g, points, false );
			} catch (Exception) {}
		}

		public override void RenderSurfaceLines( Graphics g, PointF[] points, Surface surface, Side side ) {
			try {
				if (surfaceChartProps.BoundaryLines || surface != Surface.Top) {
					base.SeriesDrawing.MarkerOutline.PaintPolygon( g, points );
				}
			} catch (Exception) {}
		}
	}
}
