using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Rect3DHugged.
	/// </summary>
	public class Rect3DHugged : Rect3DSingleFile
	{
		/// <summary>
		/// This must be set through SetHugger before rendering; ArrangeAndRenderSurface
		/// dereferences it without a check.
		/// </summary>
		internal Rect3DHugger rect3DOuter = null;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="originPoint">The rectangle's origin as Pt3D.</param>
		/// <param name="width">The rectangle's width.</param>
		/// <param name="height">The rectangle's height.</param>
		/// <param name="depth">The rectangle's depth.</param>
		/// <param name="axisOrient">The sectioning axis.</param>
		public Rect3DHugged(Object owner, Pt3D originPoint, float width, float height, float depth, AxisOrientation axisOrient):
			base(owner, originPoint, width, height, depth, axisOrient)
		{
		}

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="axisOrient">the sectioning axis.</param>
		public Rect3DHugged(Object owner, AxisOrientation axisOrient):
			base(owner, new Pt3D(0.0F, 0.0F, 0.0F), 0.0F, 0.0F, 0.0F, axisOrient)
		{
		}

		/// <summary>
		/// Establish the 'hugger' from which surfaces (flattop walls only of the hugger with interior=included) facing away and surfaces towards the hugged rect3d are rendered.
		/// </summary>
		/// <param name="rectHugger">the hugger.</param>
		public void SetHugger(Rect3DHugger rectHugger)
		{
			rect3DOuter = rectHugger;
		}

		/// <summary>
		/// Arrange, apply transform and render surfaces facing towards and away from the hugger.
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="iPoly">Polygon to operator against.</param>
		/// <param name="points">array of four points representing resultant transformed Rect3D0 to operate on.</param>
		protected override void ArrangeAndRenderSurface(System.Drawing.Graphics g, int iPoly, PointF[] points)
		{
			// we want to render the thick edges of surfaces that are adjacent to the surface being rendered,
			// first those of the hugger facing away, then those facing towards the focal point.

			Surface surface = this.Polygons[iPoly].Surface;
			Side sideRendered = this.Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;
			PointF[] ptsThickEdge = new PointF[4];

			// ARRANGEMENT1:
			// take all the surfaces away from surface being rendered.
			for (Surface s = Surface.Bottom; s <= Surface.Back; s++)
			{
				// A hugger edge is drawn only when the neighbouring surface is not an included
				// interior wall of this box and faces away, so it ends up behind this surface.
				if (Rect3D.AreSurfacesAdjacent(surface, s) && !this.IsSurfaceIncluded(s, Side.Interior)
					&& this.rect3DOuter.IsSurfaceFacingAway(s))
				{
					ThickEdgeHints hints = ThickEdgeHints.ThickEdgeHintsForSurfacePair(surface, s);

					this.rect3DOuter.ArrangeAndRenderSurfaceThickEdge(g, s, Side.Exterior, ptsThickEdge, ref hints);
				}
			}

			// ARRANGEMENT2
			if (sideRendered == Side.Interior)
				base.ArrangeAndRenderSurface(g, iPoly, points);

			// ARRANGEMENT3
			// render all the surfaces towards the flattop area
			for (Surface s = Surface.Bottom; s <= Surface.Back; s++)
			{
				// Edges facing the viewer are drawn after the fill so they overlap it.
				if (Rect3D.AreSurfacesAdjacent(surface, s) && !this.IsSurfaceIncluded(s, Side.Interior)
					&& this.rect3DOuter.IsSurfaceFacingTowards(s))
				{
					ThickEdgeHints hints = ThickEdgeHints.ThickEdgeHintsForSurfacePair(surface, s);

					this.rect3DOuter.ArrangeAndRenderSurfaceThickEdge(g, s, Side.Exterior, ptsThickEdge, ref hints);
				}
			}
		}
	}
}
