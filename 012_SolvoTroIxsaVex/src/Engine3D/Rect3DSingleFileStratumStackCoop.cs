using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Rect3DSingleFileStratumStackCoop.
	/// </summary>
	public class Rect3DSingleFileStratumStackCoop : Rect3DSingleFile
	{
		internal int iTotalStrata;
		/// <summary>
		/// This is indexed [stratum, surface], and the second dimension of 6 matches the six
		/// Surface values.
		/// </summary>
		internal RectangleF[,] boundingRects;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="originPoint">The rectangle's origin as Pt3D.</param>
		/// <param name="width">The rectangle's width.</param>
		/// <param name="height">The rectangle's height.</param>
		/// <param name="depth">The rectangle's depth.</param>
		/// <param name="axisOrient">The sectioning axis.</param>
		public Rect3DSingleFileStratumStackCoop(Object owner, Pt3D originPoint, float width, float height, float depth, AxisOrientation axisOrient, int iTotalStrata):
			base(owner, originPoint, width, height, depth, axisOrient)
		{
			this.iTotalStrata = iTotalStrata;
			this.boundingRects = new RectangleF[this.iTotalStrata, 6];
		}

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The rectangle's owner.</param>
		/// <param name="axisOrient">The sectioning axis.</param>
		public Rect3DSingleFileStratumStackCoop(Object owner, AxisOrientation axisOrient, int iTotalStrata):
			base(owner, axisOrient)
		{
			this.iTotalStrata = iTotalStrata;
			this.boundingRects = new RectangleF[this.iTotalStrata, 6];
		}

		/// <summary>
		/// Resolve the VRC counterparts for the rect3d given transformer.
		/// </summary>
		/// <param name="transformer"></param>
		public override void ResolveTransform(Transform3D transformer)
		{
			// The base resolves and sorts the children first, so their view vertices are current
			// before the bounds are gathered.
			base.ResolveTransform(transformer);

			// Find bounding rectangles for each Stratum on each surface.

			PointF[] points = new PointF[4];

			for (int nthStratum = 0; nthStratum < this.iTotalStrata; ++nthStratum)
			{
				for (Surface nthSurface = Surface.Bottom; nthSurface < Surface.Size; ++nthSurface)
				{
					RectangleF boundingRect = RectangleF.Empty;
					bool bIsFirstBoundingRectangle = true;

					// find all children overtopping nthStratum, then find the boundingRect surrounding them one-by-one.

					for (int nthChild = 0; nthChild < this.listChildren.Count; ++nthChild)
					{
						// Every child must be a StratumStack3D; any other child type makes this
						// cast throw.
						StratumStack3D child = (StratumStack3D)this.listChildren[nthChild];

						if (child.IsStratumPresent(nthStratum))
						{
							child.FillArrayWithPolygonSurfaceVertices(nthSurface, nthStratum, points);

							for (int i = 0; i < points.Length; ++i)
							{
								// The first vertex seeds the rectangle, so it is not unioned with
								// RectangleF.Empty at (0,0).
								if (bIsFirstBoundingRectangle)
								{
									boundingRect = new RectangleF(points[i], new SizeF(0.0F, 0.0F));
									bIsFirstBoundingRectangle = false;
									continue;
								}

								boundingRect = RectangleF.Union(boundingRect, new RectangleF(points[i], new SizeF(0.0F, 0.0F)));
							}
						}
					}

					// If no child has this stratum, the entry stays RectangleF.Empty.
					this.boundingRects[nthStratum, (int)nthSurface] = boundingRect;
				}
			}
		}

		/// <summary>
		/// Get the bounding rectangle covering all stratum stacks on a given surface at a given stratum ID.
		/// </summary>
		public RectangleF GetBoundingRect(Surface surface, int stratumID)
		{
			// Valid only after ResolveTransform; stratumID must lie in 0..iTotalStrata-1.
			return this.boundingRects[stratumID, (int)surface];
		}
	}
}
