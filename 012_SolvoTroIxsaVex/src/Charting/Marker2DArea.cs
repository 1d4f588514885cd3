/*
 * Area-series marker for one data point. Its Paint draws nothing. GetMarkerLabelPoint anchors
 * labels at the data point's X and the halfway Y passed in by the caller, and PaintYErrorBar uses
 * that same point for the Y error bar.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Web;
using SolvoTro;

namespace SolvoTro.IxsaVex.Charting {
	public class Marker2DArea:MarkerBase
	{

		float yHalfway;

		public Marker2DArea(Grid grid,
			SeriesDrawing wrapper,
			int dataPointIndex,
			PointF p,
			TextPainter.LabelPosition pos,
			ArrayList markerLabelData,
			float halfwayY ) 
			: base(grid, wrapper,dataPointIndex,p,pos,markerLabelData) 
			{
				yHalfway = halfwayY;
			}

		protected override PointF GetMarkerLabelPoint()
		{
			PointF p = new PointF();

			p.Y = this.yHalfway;
			p.X = this.Point.X;

			return p;
		}
		public override void Paint(PaintEventArgs e)
		{
		}

		protected override bool ErrorBarsSupported()
		{
			return true;
		}
	}
}
