/*
 * Hosts a 3D box used only to place axis labels. The constructor builds a Rect3DStepper around
 * this object, and the geometry members forward to it. On the front surface, GetStepRules turns
 * the axis decor rules from the shared ChartGenerationContext into one stepping rule along the
 * chosen axis. It also sets that axis's label alignment from the projected slope and position, and
 * ProcessStep draws each step's label with those same label properties. Box faces are painted only
 * when bDoDebugRects is set, and step dots only when bDoDebugHotSpots is set.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Platform for holding a RECT3D which can have
	/// diagnostic lines and translucent panels turned on and off
	/// as the only "activity" however.
	/// </summary>
	public class Marker3DLabelHost : Marker3DFig, IRect3DRender, IStep
	{
		internal Rect3DStepper	rect3D			= null;
		internal ChartGenerationContext ctx;
		internal AxisOrientation axisOrientation;

		/// <summary>
		/// Both debug flags start false and nothing here sets them. When they are true, the box
		/// faces and each step point are drawn for inspection.
		/// </summary>
		internal bool	bDoDebugRects		= false;
		internal bool	bDoDebugHotSpots	= false;
		
		public Marker3DLabelHost( Pt3D	originPoint, 
			float	width,
			float	height,
			float	depth,
			ChartGenerationContext ctx,
			AxisOrientation axisOrientation)
			: base ((SeriesDrawing) null,  -1)
		{
			rect3D = new Rect3DStepper( this,
				originPoint,
				width,
				height,
				depth);

			rect3D.EnableInteriors(true);
			this.ctx = ctx;
			this.axisOrientation = axisOrientation;
		}
		
		// allow creation without any attributes supplied
		protected Marker3DLabelHost()
		{
			// rect3D stays null here, so every member that forwards to it throws
			// NullReferenceException until it is assigned, and the implicit Rect3D conversion
			// returns null.
			rect3D = null;
		}

		/// <summary>
		/// Get the rect value.
		/// </summary>
		/// <param name="marker3DLabelHost">the object</param>
		/// <returns>rect 3d</returns>
		public static implicit operator Rect3D (Marker3DLabelHost marker3DLabelHost) {
			return marker3DLabelHost.rect3D;
		}

		#region IRect3DRender implementation
		public Pt3D OriginPoint {
			get {
				return rect3D.GetOrigin();
			}
		}
		public float Width {
			get {
				return rect3D.GetWidth();
			}
		}
		public float Height {
			get {
				return rect3D.GetHeight();
			}
		}
		public float Depth {
			get {
				return rect3D.GetDepth();
			}
		}

		public void IncludeSurface( Surface surface, bool bInclude ) {
			rect3D.IncludeSurface( surface, bInclude );
		}
		public void EnableInteriors( bool bEnable ) {
			rect3D.EnableInteriors( bEnable );
		}
		public void Translate( ref Pt3D ptTranslation ) {
			rect3D.Translate( ref ptTranslation );
		}

		public virtual void RenderSurfaceFill( Graphics g, PointF[] points, Surface surface, Side side ) {
			if (bDoDebugRects) {
				// Debug only: the front face is tinted yellow and every other face light blue,
				// both with alpha 100 so the chart shows through.
				Brush brush = new SolidBrush (surface == Surface.Front ? Color.FromArgb(100, Color.Yellow) : Color.FromArgb(100, Color.LightBlue));
				g.FillPolygon (brush, points);
				brush.Dispose();
			}
		}
		public virtual void RenderSurfaceLines( Graphics g, PointF[] points, Surface surface, Side side ) {
			if (bDoDebugRects) {
				Pen pen = new Pen (Color.Black, 1);
				g.DrawPolygon (pen, points);
				pen.Dispose();
			}
		}

		public virtual void FlipXY() {
			rect3D.FlipXY();
		}
		public virtual void FlipXYWithXDown(float xExtentAdj ) {
			rect3D.FlipXYWithXDown(xExtentAdj);
		}

		public void ResolveTransform( Transform3D transformer ) {
			rect3D.ResolveTransform( transformer );
		}
		#endregion

		#region IStep implementation
	
		public StepRules[] GetStepRules( Surface surface, Side side, int surfaceMostTowards) {
			StepRules[] stepRules = null;

			if (surface == Surface.Front) {
				Axis3DLinear axis = null;
				// NaN marks the label centre as unset. It is replaced only in a branch whose decor
				// rules are on, and it is read only under the same condition.
				Pt3D ptLabelCenter = new Pt3D (float.NaN, float.NaN, float.NaN);
				AxisDecorRules dr;

				switch (axisOrientation) {
					case AxisOrientation.xAxis:
						axis = ctx.XAxis3D;
						dr = ctx.GetDecorRules( AxisTypes.X3D, DecorType.Label );
						if (dr.DoDecor) {
							stepRules = new StepRules[1];
							stepRules[0].AxisOrientationStep	= AxisOrientation.xAxis;
							stepRules[0].ValFirst				= dr.FirstDataPoint;

							// Steps run along the box edge at top (Y + Height) and back (Z +
							// Depth), from dr.First to dr.Cutoff. For example, origin (0,0,0),
							// size 10x5x2, First 1 and Cutoff 9 give first point (1,5,2), cutoff
							// (9,5,2) and a label centre with X 5.
							stepRules[0].FirstPoint				= new Pt3D ((float) dr.First,	this.OriginPoint.Y + this.Height,	this.OriginPoint.Z + this.Depth);
							Pt3D ptCutoff = new Pt3D (stepRules[0].FirstPoint);	ptCutoff.X = (float) dr.Cutoff;
							stepRules[0].CutoffPoint			= ptCutoff;
							stepRules[0].Interval				= (float) dr.Interval;

							stepRules[0].AxisOrientationParallel= AxisOrientation.xAxis;
							stepRules[0].ParallelOffset			= 0;

							ptLabelCenter = stepRules[0].FirstPoint;
							ptLabelCenter.X = (stepRules[0].FirstPoint.X + stepRules[0].CutoffPoint.X) / 2;
						}
						break;
					
					case AxisOrientation.yAxis:
						axis = ctx.YAxis3D;
						dr = ctx.GetDecorRules( AxisTypes.Y3D, DecorType.Label );
						if (dr.DoDecor) {
							stepRules = new StepRules[1];
							stepRules[0].AxisOrientationStep	= AxisOrientation.yAxis;
							stepRules[0].ValFirst				= dr.FirstDataPoint;

							stepRules[0].FirstPoint				= new Pt3D (this.OriginPoint.X + this.Width,	 (float) dr.First,			this.OriginPoint.Z + this.Depth);
							Pt3D ptCutoff = new Pt3D (stepRules[0].FirstPoint); ptCutoff.Y = (float) dr.Cutoff;
							stepRules[0].CutoffPoint			= ptCutoff;
							stepRules[0].Interval				= (float) dr.Interval;

							stepRules[0].AxisOrientationParallel= AxisOrientation.yAxis;
							stepRules[0].ParallelOffset			= 0;

							ptLabelCenter = stepRules[0].FirstPoint;
							ptLabelCenter.Y = (stepRules[0].FirstPoint.Y + stepRules[0].CutoffPoint.Y) / 2;
						}
						break;
					
					case AxisOrientation.zAxis:
						axis = ctx.ZAxis3D;
						dr = ctx.GetDecorRules( AxisTypes.Z3D, DecorType.Label );
						if (dr.DoDecor) {
							stepRules = new StepRules[1];
							stepRules[0].AxisOrientationStep	= AxisOrientation.zAxis;
							stepRules[0].ValFirst				= dr.FirstDataPoint;

							stepRules[0].FirstPoint				= new Pt3D (this.OriginPoint.X + this.Width,	 this.OriginPoint.Y + this.Height,	(float) dr.First);
							Pt3D ptCutoff = new Pt3D (stepRules[0].FirstPoint); ptCutoff.Z = (float) dr.Cutoff;
							stepRules[0].CutoffPoint			= ptCutoff;
							stepRules[0].Interval				= (float) dr.Interval;

							stepRules[0].AxisOrientationParallel= AxisOrientation.zAxis;
							stepRules[0].ParallelOffset			= 0;

							ptLabelCenter = stepRules[0].FirstPoint;
							ptLabelCenter.Z = (stepRules[0].FirstPoint.Z + stepRules[0].CutoffPoint.Z) / 2;
						}
						break;
					default:
						// Gives dr a value so it is definitely assigned before the check below;
						// stepRules stays null on this path.
						dr = new AxisDecorRules(false, false, 0,0,0,0);
						break;
				}

				if (dr.DoDecor) {
					// Copies are passed by ref to the projection call, and whatever it leaves in
					// them is copied back into the rule's end points.
					Pt3D ptFirstPoint	= new Pt3D (stepRules[0].FirstPoint);
					Pt3D ptCutoffPoint	= new Pt3D (stepRules[0].CutoffPoint);

					float slopeParallel = ctx.GetSlopeBetweenProjectedPoints( ref ptFirstPoint, ref ptCutoffPoint);
					stepRules[0].FirstPoint.Assignment(ptFirstPoint);
					stepRules[0].CutoffPoint.Assignment(ptCutoffPoint);

					Rectangle rcProj = ctx.Grid.GetAxisRectangle();
					// Centre of the projected axis rectangle, computed with integer halves. The
					// angle from it to the label centre, together with the edge slope, picks the
					// alignment set on the axis labels.
					PointF ptProjCenter = new PointF (rcProj.Left + rcProj.Width / 2, rcProj.Top + rcProj.Height / 2);
					float	angleTangent = ctx.GetAngleBetweenProjectedPoints( ref ptProjCenter, ref ptLabelCenter);

					TextPainter.LabelPosition lp = ctx.GetAlignmentForPerimeterText( slopeParallel, angleTangent );
					axis.LabelProperties.AutoSetAlignment( lp );
				}
			}

			// Null when the surface is not Front or the axis labels are off; otherwise a single
			// rule.
			return stepRules;
		}

		public void ProcessStep( Graphics g, Surface surface, Side side, AxisOrientation axisOrientationStep, double valStep, ref PointF ptStep, ref PointF ptStepParallel ) {
			// Marks the step point with a red dot of radius 2 when hot-spot debugging is on.
			if (bDoDebugHotSpots)	RenderDebugDot( g, ref ptStep, 2 );

			Axis3DLinear axis = null;
			double		val = valStep;
			// When the context is flipped with X down, the X and Y orientations read their labels
			// from each other's axis.
			switch( axisOrientation ) {
				case AxisOrientation.xAxis:
					if (ctx.IsFlipXYWithXDown)
						axis = ctx.YAxis3D;
					else
						axis = ctx.XAxis3D;
					break;
				case AxisOrientation.yAxis:
					if (ctx.IsFlipXYWithXDown)
						axis = ctx.XAxis3D;
					else
						axis = ctx.YAxis3D;
					break;
				case AxisOrientation.zAxis:
					axis = ctx.ZAxis3D;
					break;
			}
			string	lbl = null;
			// A category X axis labels by data point. The step value is truncated to an index,
			// mapped through the axis's sorted order, and that data point's label is used; valStep
			// 2.0 reads the label of GetSortedDataPoint(2). Other axes format the value itself.
			if ((AxisTypes.X3D == axis.GetAxisType()) &&(axis.AxisMode ==AxisMode.Category)) {
				int dataPtIndex = ((Axis3DX) axis).GetSortedDataPoint( (int) val );
				lbl = axis.GetLabel( dataPtIndex );
			}
			else
				lbl = axis.GetLabel (val);
			axis.LabelProperties.DrawString( g, lbl, ptStep );
		}
		#endregion

		public void RenderDebugDot (Graphics g, ref PointF ptSpot, float radius) {
			Pen pen = new Pen (Color.Black, 1);
			SolidBrush fillBrush = new SolidBrush( Color.Red );

			// A radius of 2 gives a 4x4 box starting at (X-2, Y-2), filled red and outlined black.
			float diameter = radius * 2;
			g.FillEllipse (fillBrush, ptSpot.X - radius, ptSpot.Y - radius, diameter, diameter);
			g.DrawEllipse (pen, ptSpot.X - radius, ptSpot.Y - radius, diameter, diameter);

			fillBrush.Dispose();
			pen.Dispose();
		}
	
		/// <summary>
		/// Writes no image-map entry, so label boxes produce no clickable region.
		/// </summary>
		public virtual void WriteImageMap( object appContext, System.Drawing.PointF[] points ) {
		}
	}
}
