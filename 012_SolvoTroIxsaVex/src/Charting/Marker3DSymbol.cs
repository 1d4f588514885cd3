using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Common routines for dealing in symbols and lines.
	/// </summary>
	public class Marker3DSymbol : Marker3DFig, ISpot3D {
		private Spot3DSymbol symbol;
		private MarkerBase markerBase;

		/// <summary>
		/// Preinitialize the symbols for population into the Spot3 objects.
		/// </summary>
		/// <param name="originPoint">current point</param>
		/// <param name="ptOriginPrior">priorpoent</param>
		/// <param name="grid">the grid</param>
		/// <param name="seriesDrawing">series drawing style</param>
		/// <param name="dataPointIndex">the snex point</param>
		public Marker3DSymbol (Pt3D originPoint, Pt3D ptOriginPrior, Grid grid, SeriesDrawing seriesDrawing, int dataPointIndex )
			: base (seriesDrawing, dataPointIndex) {
			symbol = new Spot3DSymbol (this, originPoint, ptOriginPrior);
			// Starts at an empty point; the real point is set by UpdateHitTestingForPoint before
			// each bounding or hit query.
			markerBase = new MarkerBase (grid, seriesDrawing, dataPointIndex, new PointF (), TextPainter.LabelPosition.Center, null);
		}

		// allow creation without any attributes supplied
		protected Marker3DSymbol()
		{
			this.symbol = null;
		}
		public Spot3DSymbol GetSpot3DSymbol () {
			return symbol;
		}

		#region ISpot3D implementation

		/// <summary>
		/// The update must come first, because the bounding rectangle is read from the last point
		/// set.
		/// </summary>
		public void GetBoundingRect ( ref PointF ptSpot, out RectangleF rectBounding ) {
			this.markerBase.UpdateHitTestingForPoint (ptSpot);
			rectBounding = markerBase.GetSymbolBoundingRect();
		}
		/// <summary>
		/// Draw order: depth stick, then the line to the prior point, then the symbol, so the
		/// symbol sits on top of both lines.
		/// </summary>
		public void Render (Graphics g, ref PointF ptSpot) {
			if (this.SeriesDrawing.SticksOn) {
				// draw the stick line for the depth of each point
				Line stickLine = this.SeriesDrawing.MarkerLine;
				stickLine.PaintLine (g, ptSpot, symbol.GetPointStickEndView());
			}
			if (this.SeriesDrawing.LinesOn) {
				// draw a line from previous spot to here
				Line lineLines = this.SeriesDrawing.MarkerLine;
				PointF ptSpotPrior = symbol.GetPointSymbolPriorView();
				// A NaN prior point means there is no earlier point, e.g. the first one, so no
				// connecting line is drawn.
				if (!float.IsNaN(ptSpotPrior.X)) {
					lineLines.PaintLine (g, ptSpot, ptSpotPrior);
				}
			}
			// center the spot
			this.markerBase.PaintTheSymbolAt (g, ptSpot);
		}
		/// <summary>
		/// Truncates the test point to whole pixels and tests against markerBase's last updated
		/// spot.
		/// </summary>
		public HitResult3D HitTest ( ref PointF ptSpot, ref PointF ptTest ) {

			// first see if you are within our bounding rectangle - circumstancial opt
			HitResult3D hit = null;
			Point point = new Point ((int) ptTest.X, (int) ptTest.Y);
			if (markerBase.IsPointInObject (point))
				hit = new HitResult3D (symbol, this,
										this, Surface.Front, Side.Exterior );
			return hit;
		}
		#endregion

		#region IRider implementation
		/// <summary>
		/// Label is the world position "(x, y, z)", each part in its axis's format mask when one is
		/// set. Any failure gives "(0, 0, 0)".
		/// </summary>
		protected override string GetLabel(ImageMapContext imageMapContext) {
			string lbl;
			try {
				float val_X = symbol.GetOrigin().X;
				float val_Y = symbol.GetOrigin().Y;
				float val_Z = symbol.GetOrigin().Z;
				lbl = "(";
				if (imageMapContext.Grid.Axis3DX.LabelFormatMask != null)
					lbl += val_X.ToString(imageMapContext.Grid.Axis3DX.LabelFormatMask);
				else
					lbl += val_X.ToString();
				lbl += ", ";

				if (imageMapContext.Grid.Axis3DY.LabelFormatMask != null)
					lbl += val_Y.ToString(imageMapContext.Grid.Axis3DY.LabelFormatMask);
				else
					lbl += val_Y.ToString();
				lbl += ", ";

				if (imageMapContext.Grid.Axis3DZ.LabelFormatMask != null)
					lbl += val_Z.ToString(imageMapContext.Grid.Axis3DZ.LabelFormatMask);
				else
					lbl += val_Z.ToString();
				lbl += ")";

			} catch (Exception) {
				lbl = "(0, 0, 0)";
			}
			return lbl;
		}

		public virtual void WriteImageMap( object appContext, ref PointF ptSpot ) {
			ImageMapContext imageMapContext = (ImageMapContext) appContext;
			// make a click-away for each of the bars in the chart, does not need the client region since the client has opted
			// for this kind of region to be posted
			RectangleF rectBounding;
			GetBoundingRect (ref ptSpot, out rectBounding );

			// Rounds to whole pixels by adding .5 before truncating, e.g. 3.6 becomes 4 and 3.4
			// becomes 3.
			Rectangle rectClientBar = new Rectangle( (int) (rectBounding.X + .5), (int) (rectBounding.Y + .5), (int) (rectBounding.Width + .5), (int) (rectBounding.Height + .5));
			imageMapContext.VisualGridObj3D.WriteImageMapRect( imageMapContext.Grid, imageMapContext.Output,
				rectClientBar, this.GetUrl(), this.GetLabel(imageMapContext), this.GetExtraString() );

		}
		#endregion

	}
}
