using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Rect3DHugger.
	/// </summary>
	public class Rect3DHugger : Rect3DClosestVertex
	{
		/// <summary>
		/// This is the thickness in world units per axis: the pixel thickness divided by each axis
		/// scale.
		/// </summary>
		internal Pt3D thicknessPoint;
		internal Rect3D rect3DInner = null;

		internal Transform3D transformer = null;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="rect3DInner">The hugged inner rectangle.</param>
		/// <param name="thickness">The uniform positive thickness offset in pixels.</param>
		/// <param name="ptScale">The current time scaling factors on the cartesian system.</param>
		public Rect3DHugger(Object owner, Rect3D rect3DInner, float thickness, ref Pt3D ptScale):
			base(owner, new Pt3D(0.0F, 0.0F, 0.0F), 0.0F, 0.0F, 0.0F)
		{
			this.rect3DInner = rect3DInner;
			// The inner box is also the hugger's child, so it is translated, flipped and resolved
			// with it.
			Add(this.rect3DInner);

			// Any zero component of ptScale makes the matching thickness infinite.
			this.thicknessPoint.X = thickness / ptScale.X;
			this.thicknessPoint.Y = thickness / ptScale.Y;
			this.thicknessPoint.Z = thickness / ptScale.Z;

			Pt3D ptTranslation = new Pt3D(0.0F, 0.0F, 0.0F);
			float width = rect3DInner.GetWidth();
			float height = rect3DInner.GetHeight();
			float depth = rect3DInner.GetDepth();

			// Left, bottom and back walls both move the origin back and grow the size. Right, top
			// and front walls only grow the size. Example: thickness 2 with left and right walls
			// turns x 10..20 into 8..22.
			if (this.rect3DInner.IsSurfaceIncluded(Surface.Left, Side.Interior))
			{
				ptTranslation.X -= thicknessPoint.X;
				width += thicknessPoint.X;
			}

			if (this.rect3DInner.IsSurfaceIncluded(Surface.Bottom, Side.Interior))
			{
				ptTranslation.Y -= thicknessPoint.Y;
				height += thicknessPoint.Y;
			}

            if (this.rect3DInner.IsSurfaceIncluded(Surface.Back, Side.Interior))
			{
				ptTranslation.Z -= thicknessPoint.Z;
				depth += thicknessPoint.Z;
			}

			if (this.rect3DInner.IsSurfaceIncluded(Surface.Right, Side.Interior))
			{
				width += thicknessPoint.X;
			}

			if (this.rect3DInner.IsSurfaceIncluded(Surface.Top, Side.Interior))
			{
				height += thicknessPoint.Y;
			}

			if (this.rect3DInner.IsSurfaceIncluded(Surface.Front, Side.Interior))
			{
				depth += thicknessPoint.Z;
			}

			Pt3D ptOrigin = rect3DInner.GetOrigin();

			ptOrigin.Translate(ref ptTranslation);

			this.EstablishExtents(ref ptOrigin, width, height, depth);

			this.EnableInteriors(true);

			// Every surface is first excluded, then only the exterior sides next to walls or
			// visible neighbours are switched back on.
			this.IncludeSurfaces(Side.Interior, false); // no manufactured rendering for interior surfaces on the hugger.
			this.IncludeSurfaces(Side.Exterior, false);

			for (Surface s = Surface.Bottom; s <= Surface.Back; s++)
			{
				if (this.rect3DInner.IsSurfaceIncluded(s, Side.Interior) || this.rect3DInner.IsAnyAdjacentWallVisible(s))
				{
					this.IncludeSurface(s, Side.Exterior, true);
				}
			}
		}

		/// <summary>
		/// Get the thickness of the hugger.
		/// </summary>
		/// <param name="thickness">The total offset relative to the thickness for the outer rect3d0 rect3d0_hugger.</param>
		public void GetThickness(out Pt3D thickness)
		{
			thickness = thicknessPoint;
		}

		/// <summary>
		/// Arrange, apply transform and render surfaces only those that are included, and only those determined through HitTest.
		/// For example, the bottom surface of the hugger is NONE, but the inner rect3d0 is FULL, in which case only the bottom
		/// surface of the inner rect3d0 will be rendered.
		/// This way we can take advantage of texture mapping, and avoid two complicated cross relationships against
		/// the hugger and the inner-hugged.
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="iPoly">Relative polygon index.</param>
		/// <param name="points">array of four points representing resultant transformed Rect3D0 to operate on.</param>
		protected override void ArrangeAndRenderSurface(System.Drawing.Graphics g, int iPoly, PointF[] points)
		{
			Surface surface = this.Polygons[iPoly].Surface;
			Side sideRendered = this.Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;

			// A hugger surface is drawn only where the inner box has a wall on that side.
			if (this.rect3DInner.IsSurfaceIncluded(surface, Side.Interior))
			{
				base.ArrangeAndRenderSurface(g, iPoly, points);
			}
			return;
		}	

		/// <summary>
		/// Arrange, apply transform and render surface take into account the appearance of an edge.
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="side">side</param>
		/// <param name="points">points</param>
		public void ArrangeAndRenderSurfaceThickEdge(System.Drawing.Graphics g, Surface surface, Side side, PointF[] points, ref ThickEdgeHints hints)
		{
			// A zero-thickness hugger has inner and outer vertices that coincide, so nothing is
			// drawn.
			if (this.thicknessPoint.X == 0.0F && this.thicknessPoint.Y == 0.0F && this.thicknessPoint.Z == 0.0F)
				return;	// Disable for no-thickness hugger.

			IRect3DRender owner = (IRect3DRender)this.owner;

			int vertex1 = Rect3D.Edges[(int)hints.idEdge].VertexID1;
			int vertex2 = Rect3D.Edges[(int)hints.idEdge].VertexID2;

			// The band between the outer and inner edge is filled only when the surface faces the
			// viewer; the edge lines are drawn either way.
			if (this.IsSurfaceFacingTowards(surface))
			{
				// Render Fill as Quadrilateral.
				this.GetVertexView(vertex1, out points[0]);
				this.rect3DInner.GetVertexView(vertex1, out points[1]);
				this.rect3DInner.GetVertexView(vertex2, out points[2]);
				this.GetVertexView(vertex2, out points[3]);

				owner.RenderSurfaceFill(g, points, surface, side);
			}

			// Render Lines
			PointF[] ptsLines = new PointF[2];

			this.GetVertexView(vertex1, out ptsLines[0]);
			this.GetVertexView(vertex2, out ptsLines[1]);
			owner.RenderSurfaceLines(g, ptsLines, surface, side);	// outer surface edge

			this.rect3DInner.GetVertexView(vertex1, out ptsLines[0]);
			this.rect3DInner.GetVertexView(vertex2, out ptsLines[1]);
			owner.RenderSurfaceLines(g, ptsLines, surface, side);	// inner surface edge

			// Render the two Lines, as they will face away from or to one another and show up
			// if not within some sort of surface polygon fill from the two outer vertices that make their way to inner vertices.
			if (!this.rect3DInner.IsSurfaceIncluded(hints.surfaceAdjacentAtVertexA, Side.Interior))
			{
				this.GetVertexView(vertex1, out ptsLines[0]);
				this.rect3DInner.GetVertexView(vertex1, out ptsLines[1]);

				owner.RenderSurfaceLines(g, ptsLines, surface, side);	// vertex1 spanning from outer hugger to inner rect3d0
			}

			if (!this.rect3DInner.IsSurfaceIncluded(hints.surfaceAdjacentAtVertexB, Side.Interior))
			{
				this.GetVertexView(vertex2, out ptsLines[0]);
				this.rect3DInner.GetVertexView(vertex2, out ptsLines[1]);

				owner.RenderSurfaceLines(g, ptsLines, surface, side);	// vertex2 spanning from outer hugger to inner rect3d0
			}

			if (this.owner is IStep)
			{
				IStep owner2 = (IStep)this.owner;
				// Rules are requested for this particular edge, unlike a surface render, which
				// passes -1.
				StepRules[] rules = owner2.GetStepRules(surface, side, (int)hints.idEdge);

				if (rules != null)
				{
					this.RenderSurfaceDecorationDriver(g, surface, side, this.transformer, rules);
				}
			}
		}

		/// <summary>
		/// Test the arrangement of a surface against a point ptText and determine if it hits.
		/// </summary>
		/// <param name="iPoly">Relative polygon index.</param>
		/// <param name="points">An array of points that describe the polygon.</param>
		/// <param name="ptTest">ptTest to to test; points are floating points meant to consider scrolling and zooming and perform inverse transformation back to world coordinates.</param>
		/// <returns>HitResult3D0 none, one or more rect3d0s, depending on ptTest.</returns>
		public override HitResult3D ArrangeAndHitTestSurface(int iPoly, PointF[] points, ref PointF ptTest)
		{
			HitResult3D result = null;
			Surface surface = this.Polygons[iPoly].Surface;
			Side sideFacing = this.Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;

			// Hit testing follows the same rule as rendering, so an undrawn surface can never
			// report a hit.
			if (this.rect3DInner.IsSurfaceIncluded(surface, Side.Interior))
			{
				result = base.ArrangeAndHitTestSurface(iPoly, points, ref ptTest);
			}

			return result;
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
	}
}
