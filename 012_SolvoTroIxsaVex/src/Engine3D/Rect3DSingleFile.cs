using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Rect3DSingleFile.
	/// </summary>
	public class Rect3DSingleFile : Rect3D
	{
		/// <summary>
		/// Children are kept in insertion order until ResolveTransform sorts them; rendering walks
		/// the list front to back, while hit testing and the image map walk it back to front.
		/// </summary>
		internal ArrayList listChildren;
		internal AxisOrientation axisOrientation;

		/// <summary>
		/// Set only by ResolveTransform, so decorations drawn before the first resolve get a null
		/// transformer.
		/// </summary>
		internal Transform3D transformer = null;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="originPoint">The rectangle's origin as Pt3D.</param>
		/// <param name="width">The rectangle's width.</param>
		/// <param name="height">The rectangle's height.</param>
		/// <param name="depth">The rectangle's depth.</param>
		/// <param name="axisOrient">The sectioning axis.</param>
		public Rect3DSingleFile(Object owner, Pt3D originPoint, float width, float height, float depth, AxisOrientation axisOrient):
			base(owner, originPoint, width, height, depth)
		{
			// The sectioning axis decides which dimension CreateSubordindateSection divides and
			// which side of each child ResolveTransform takes from the child.
			axisOrientation = axisOrient;

			listChildren = new ArrayList();
		}

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="axisOrient">The sectioning axis.</param>
		public Rect3DSingleFile(Object owner, AxisOrientation axisOrient):
			base(owner, new Pt3D(0.0F, 0.0F, 0.0F), 0.0F, 0.0F, 0.0F)
		{
			axisOrientation = axisOrient;

			listChildren = new ArrayList();
		}

		/// <summary>
		/// Add a child rectangle.
		/// </summary>
		/// <param name="child">The child rectangle.</param>
		public void Add(Rect3D child)
		{
			listChildren.Add(child);
		}

		/// <summary>
		/// Add a child rectangle and redimension as necessary.
		/// </summary>
		/// <param name="child">The child rectangle.</param>
		public void AddEncompass(Rect3D child)
		{
			// The child's own extents seed the bounds, so a first child on an empty rectangle sets
			// them outright.
			Pt3D ptChild = child.GetOrigin();
			float xOrigin = ptChild.X;
			float xLimit = xOrigin + child.GetWidth();

			float yOrigin = ptChild.Y;
			float yLimit = yOrigin + child.GetHeight();

			float zOrigin = ptChild.Z;
			float zLimit = zOrigin + child.GetDepth();

			// An all-zero size means "not yet sized", so the current origin is not merged in;
			// otherwise a zero-size box at (0,0,0) would drag the bounds to the origin.
			if (width != 0.0F || height != 0.0F || depth != 0.0F)
			{
				xOrigin = Math.Min(xOrigin, originPoint.X);
				xLimit = Math.Max(xLimit, originPoint.X + width);
			
				yOrigin = Math.Min(yOrigin, originPoint.Y);
				yLimit = Math.Max(yLimit, originPoint.Y + height);

				zOrigin = Math.Min(zOrigin, originPoint.Z);
				zLimit = Math.Max(zLimit, originPoint.Z + depth);
			}

			Pt3D pt = new Pt3D(xOrigin, yOrigin, zOrigin);

			// Example: this box spans x 0..10, and the child starts at x 5 with width 10, so x
			// runs 0..15 and the width becomes 15.
			EstablishExtents(ref pt, xLimit - xOrigin, yLimit - yOrigin, zLimit - zOrigin);

			listChildren.Add(child);
		}

		/// <summary>
		/// Add a child that is positioned relative to the origin.  However, translation is ignored on the designated axis,
		/// where translation must be zero on that axis anyway.
		/// </summary>
		/// <param name="child">the child rectangle.</param>
		/// <param name="axisIgnore">the axis along which translation is ignored and must be implicitly zero.</param>
		public void AddRelative(Rect3D child, AxisOrientation axisIgnore)
		{
			// The ignored axis keeps zero translation, so the child stays where it is along that
			// axis.
			Pt3D ptTranslate = new Pt3D(0.0F, 0.0F, 0.0F);

			if (axisIgnore != AxisOrientation.xAxis)
				ptTranslate.X = this.originPoint.X;

			if (axisIgnore != AxisOrientation.yAxis)
				ptTranslate.Y = this.originPoint.Y;

			if (axisIgnore != AxisOrientation.zAxis)
				ptTranslate.Z = this.originPoint.Z;

			// The child is translated before it is added; translating this rectangle afterwards
			// moves the child again with it.
			child.Translate(ref ptTranslate);

			this.Add(child);
		}

		/// <summary>
		/// Create a subordinate section.
		/// </summary>
		public Rect3DSingleFile CreateSubordindateSection(Object owner, int nthSection, int totalSections, AxisOrientation axisOrient)
		{
			Pt3D originPoint = this.originPoint;
			float width = this.width;
			float height = this.height;
			float depth = this.depth;

			// Only the sectioning axis is divided; the other two dimensions are copied whole.
			// totalSections must be nonzero, and with float division a zero count gives infinite
			// sizes rather than an exception.
			switch (this.axisOrientation)
			{
				case AxisOrientation.xAxis:
					width /= totalSections;
					// Example: a width of 90 in 3 sections gives section 2 a width of 30, starting
					// at origin X + 60.
					originPoint.X = this.originPoint.X + (nthSection * width);

					break;

				case AxisOrientation.yAxis:
					height /= totalSections;
					originPoint.Y = this.originPoint.Y + (nthSection * height);

					break;

				case AxisOrientation.zAxis:
					depth /= totalSections;
					originPoint.Z = this.originPoint.Z + (nthSection * depth);

					break;
			}

			Rect3DSingleFile rect = new Rect3DSingleFile(owner, originPoint, width, height, depth, axisOrient);

			return rect;
		}

		/// <summary>
		/// Create a subordinate section for a strat stack coop having iTotalStrata strata.
		/// </summary>
		public Rect3DSingleFileStratumStackCoop CreateSubordindateSection(Object owner, int nthSection, int totalSections, AxisOrientation axisOrient, int iTotalStrata)
		{
			Pt3D originPoint = this.originPoint;
			float width = this.width;
			float height = this.height;
			float depth = this.depth;

			// This uses the same split as the overload above; the difference is that the result
			// can hold iTotalStrata strata.
			switch (this.axisOrientation)
			{
				case AxisOrientation.xAxis:
					width /= totalSections;
					originPoint.X = this.originPoint.X + (nthSection * width);

					break;

				case AxisOrientation.yAxis:
					height /= totalSections;
					originPoint.Y = this.originPoint.Y + (nthSection * height);

					break;

				case AxisOrientation.zAxis:
					depth /= totalSections;
					originPoint.Z = this.originPoint.Z + (nthSection * depth);

					break;
			}

			Rect3DSingleFileStratumStackCoop rect = new Rect3DSingleFileStratumStackCoop(owner, originPoint, width, height, depth, axisOrient, iTotalStrata);

			return rect;
		}

		/// <summary>
		/// Reorient for height sectioning instead of width sectioning.
		/// </summary>
		public override void FlipXY()
		{
			// The base swaps this rectangle's own extents. The sectioning axis is then swapped to
			// match, and the children are flipped too, because they do not follow the parent by
			// themselves.
			base.FlipXY();

			// Note that z axis is off limits.

			switch (axisOrientation)
			{
				case AxisOrientation.xAxis:
					axisOrientation = AxisOrientation.yAxis;
					break;

				case AxisOrientation.yAxis:
					axisOrientation = AxisOrientation.xAxis;
					break;

				case AxisOrientation.zAxis:	// ignore;
					break;
			}

			for (int i = 0; i < listChildren.Count; ++i)
			{
				Rect3D rect = (Rect3D)listChildren[i];

				rect.FlipXY();
			}
		}

		/// <summary>
		/// Reorient for height sectioning instead of width sectioning and add projected width to xExtentAdj to correctly translate origin X.
		/// </summary>
		public override void FlipXYWithXDown(float xExtentAdj)
		{
			// Every child gets the same xExtentAdj as the parent, so all of them mirror about one
			// shared extent.
			base.FlipXYWithXDown(xExtentAdj);

			// Note that z axis is off limits.

			switch (axisOrientation)
			{
				case AxisOrientation.xAxis:
					axisOrientation = AxisOrientation.yAxis;
					break;

				case AxisOrientation.yAxis:
					axisOrientation = AxisOrientation.xAxis;
					break;

				case AxisOrientation.zAxis:	// ignore;
					break;
			}

			for (int i = 0; i < listChildren.Count; ++i)
			{
				Rect3D rect = (Rect3D)listChildren[i];

				rect.FlipXYWithXDown(xExtentAdj);
			}
		}

		/// <summary>
		/// Translate this rect3d by ptTranslation (const).
		/// </summary>
		/// <param name="ptTranslation"></param>
		public override void Translate(ref Pt3D ptTranslation)
		{
			// The children are moved by the same offset, so their positions relative to this
			// rectangle stay the same.
			base.Translate(ref ptTranslation);

			for (int i = 0; i < listChildren.Count; ++i)
			{
				Rect3D rect = (Rect3D)listChildren[i];

				rect.Translate(ref ptTranslation);
			}
		}

		/// <summary>
		/// Resolve the VRC counterparts for the rect3d given transformer.
		/// </summary>
		/// <param name="transformer"></param>
		public override void ResolveTransform(Transform3D transformer)
		{
			this.transformer = transformer;

			for (int i = 0; i < listChildren.Count; ++i)
			{
				Rect3D rect3DChild = (Rect3D)listChildren[i];

				// The child's box is widened to this rectangle's full span on the two
				// non-sectioning axes, so every child along the file is scored over the same
				// cross-section.
				float[] xSide = {this.originPoint.X, this.originPoint.X + this.width};
				float[] ySide = {this.originPoint.Y, this.originPoint.Y + this.height};
				float[] zSide = {this.originPoint.Z, this.originPoint.Z + this.depth};

				Pt3D ptOrigin = rect3DChild.GetOrigin();

				switch (this.axisOrientation)
				{
					case AxisOrientation.xAxis:
						xSide[0] = ptOrigin.X;
						xSide[1] = ptOrigin.X + rect3DChild.GetWidth();
						break;

					case AxisOrientation.yAxis:
						ySide[0] = ptOrigin.Y;
						ySide[1] = ptOrigin.Y + rect3DChild.GetHeight();
						break;

					// Any value other than x or y is treated as the z axis.
					default:
						zSide[0] = ptOrigin.Z;
						zSide[1] = ptOrigin.Z + rect3DChild.GetDepth();
						break;
				}

				// Despite the name, this keeps the largest squared projection distance over the
				// eight corners of the widened box.
				float minCopMov = float.MinValue;

				for (int c = 0; c < 2; ++c)
				{
					for (int r = 0; r < 2; ++r)
					{
						for (int q = 0; q < 2; ++q)
						{
							Pt3D ptLogical = new Pt3D(xSide[c], ySide[r], zSide[q]);
							Pt3D ptNormal;

							transformer.TransformWC3DToVRC3D(ref ptLogical, out ptNormal);

							float distanceSquared = transformer.ProjectionDistanceSquared(ref ptNormal);

							minCopMov = Math.Max(minCopMov, distanceSquared);
						}
					}
				}

				// The distance is tracked before the child resolves, and both happen before the
				// sort below, which presumably orders children by this value.
				rect3DChild.TrackDistanceSquaredCop(minCopMov);

				rect3DChild.ResolveTransform(transformer);
			}
			
			//sort listChildren.
			listChildren.Sort();

			// The base resolves last, after the children are scored and sorted.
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
			// The points array is filled here, so callers do not need to pre-fill it.
			this.FillArrayWithPolygonSurfaceVertices(iPoly, points); // update points with vertex values.

			Surface eSurfaceRendered = this.Polygons[iPoly].Surface;
			Side eSideRendered = this.Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;

			// The owner must implement IRect3DRender; the cast throws otherwise, and it runs
			// before the IStep check below.
			IRect3DRender owner = (IRect3DRender)this.owner;

			owner.RenderSurfaceFill(g, points, eSurfaceRendered, eSideRendered);

			if (this.owner != null && this.owner is IStep)
			{
				IStep owner2 = (IStep)this.owner;
				// An edge of -1 asks for rules for the whole surface rather than one edge.
				StepRules[] rules = owner2.GetStepRules(eSurfaceRendered, eSideRendered, -1);

				if (rules != null)
				{
					this.RenderSurfaceDecorationDriver(g, eSurfaceRendered, eSideRendered, this.transformer, rules);
				}
			}

			// Lines are drawn last so the step decorations do not paint over edges.
			owner.RenderSurfaceLines(g, points, eSurfaceRendered, eSideRendered);
		}

		/// <summary>
		/// Render contained Rect3D0 objects.
		/// </summary>
		/// <param name="g">Graphics</param>
		protected override void RenderContainedObjects(System.Drawing.Graphics g)
		{
			// precondition: must be sorted
			for (int i = 0; i < listChildren.Count; ++i)
			{
				Rect3D child = (Rect3D)listChildren[i];

				child.Render(g);
			}
		}

		/// <summary>
		/// Determine if ptText is within any contained object.
		/// </summary>
		/// <param name="ptTest"></param>
		/// <returns>null if there is no hit, else one of the contained objects that contains ptTest.</returns>
		public override HitResult3D HitTestContainedObjects(ref System.Drawing.PointF ptTest)
		{
			HitResult3D result = null;

			// Children are searched from last drawn to first, so the topmost painted child wins a
			// hit.
			for (int i = listChildren.Count - 1; i >= 0; --i)
			{
				Rect3D child = (Rect3D)listChildren[i];

				result = child.HitTest(ref ptTest);

				if (result != null)
					break;
			}

			return result;
		}

		/// <summary>
		/// Write contained objects' image map instructions.
		/// </summary>
		/// <param name="appContext">context which executes image map instructions</param>
		public override void WriteImageMap(Object appContext)
		{
			// Regions are written from the top-drawn child down, matching hit-test priority.
			for (int i = this.listChildren.Count -1; i >= 0; --i)
			{
				Rect3D child = (Rect3D)this.listChildren[i];

				child.WriteImageMap(appContext);
			}
		}
	}
}
