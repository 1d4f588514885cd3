using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Rect3D whose surfaces are decorated by step rules of its owner.
	/// </summary>
	public class Rect3DStepper : Rect3D
	{
		internal Transform3D transformer = null;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="originPoint">The rectangle's origin as Pt3D.</param>
		/// <param name="width">The rectangle's width.</param>
		/// <param name="height">The rectangle's height.</param>
		/// <param name="depth">The rectangle's depth.</param>

		public Rect3DStepper(Object owner, Pt3D originPoint, float width, float height, float depth):
			base(owner, originPoint, width, height, depth)
		{
		}

		/// <summary>
		/// Resolve the VRC counterparts for the rect3d given transformer.
		/// </summary>
		/// <param name="transformer"></param>
		public override void ResolveTransform(Transform3D transformer)
		{
			this.transformer = transformer;

			base.ResolveTransform(transformer);
		}

		/// <summary>
		/// Arrange, render surface fill and apply transform.  Essentially, from points, or a more derived class,
		/// apply transform, render the surface fill, render decorations, then render the lines.
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="iPoly">Polygon to operate on.</param>
		/// <param name="points">array of points that defines polygon.</param>
		protected override void ArrangeAndRenderSurface(System.Drawing.Graphics g, int iPoly, PointF[] points)
		{
			// Unlike Rect3DSingleFile, the base draws fill and lines before the decorations, so
			// the step markings are drawn over the lines.
			base.ArrangeAndRenderSurface(g, iPoly, points);

			if (this.owner != null && this.owner is IStep)
			{
				IStep owner = (IStep)this.owner;
				Surface surface = this.Polygons[iPoly].Surface;
				Side eSideRendered = this.Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;
				// The surface of polygon 5 is passed as the edge argument to GetStepRules.
				Surface eSurfaceEdge = this.Polygons[5].Surface; // this is the edge we are using to hint what edge we are dealing with
				StepRules[] rules = owner.GetStepRules(surface, eSideRendered, (int)eSurfaceEdge);

				if (rules != null)
				{
					this.RenderSurfaceDecorationDriver(g, surface, eSideRendered, this.transformer, rules);
				}
			}
		}

		/// <summary>
		/// Write Rect3D0 image map pixels.  Pixels are translated into 1x1 image map rectangles.  For each rect3d,
		/// the origin of each rectangle is placed relative to the local origin.  When 'visual' containers are culled,
		/// the origin offset must be taken into account.  In addition, color is written along with the pixels.
		/// 
		/// Base does nothing.
		/// </summary>
		/// <param name="appContext">amongst other things, responsible for writing image map pixels.</param>
		public override void WriteImageMap(Object appContext)
		{
		}
	}
}
