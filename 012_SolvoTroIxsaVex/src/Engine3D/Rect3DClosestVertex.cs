using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Engine3D
{
	/* Contains another child within its bounds for purposes of drawing order by the
	 * closest child vertex. These can be containered within each other so that the
	 * closest child object wins. This works by extending the extent of the container
	 * to encompass its child if necessary. */
	[Serializable]
	public class Rect3DClosestVertex : Rect3D
	{
		/// <summary>
		/// Holds Fig3D items. Entries are cast back to Fig3D on use, so adding anything else fails
		/// later at the cast.
		/// </summary>
		internal ArrayList
			listChildren;

		// Constructor.
		public Rect3DClosestVertex(object owner, Pt3D originPoint, 
			float width, float height, float depth) : 
			base(owner, originPoint, width, height, depth)
		{
			this.listChildren = new ArrayList();
		}

		// Constructor with an empty extent.
		public Rect3DClosestVertex(object owner) : base(owner, 
			new Pt3D(0.0f,0.0f,0.0f), 0.0f, 0.0f, 0.0f)
		{
			this.listChildren = new ArrayList();
		}

		// Add a child figure within the container. No dimensional checking here.
		// Indirect way to build a composite figure.
		public void Add(Fig3D child)
		{
			// The extent is not changed, so the child may lie outside the box.
			listChildren.Add(child);
		}

		// May add anything. Container will extend corresponding dimensions as needed.
		// and update the corners automatically.
		public void AddEncompass(Fig3D child)
		{
			Pt3D pt = child.GetOrigin();
			float xmin = pt.X;
			float xmax = xmin + child.GetWidth();
			float ymin = pt.Y;
			float ymax = ymin + child.GetHeight();
			float zmin = pt.Z;
			float zmax = zmin + child.GetDepth();

			// An all-zero extent counts as empty, so the first child sets the box instead of being
			// unioned with the origin. Example: an empty box plus a child at (5,5,5) of size 1
			// gives origin (5,5,5), not (0,0,0).
			if( (this.width != 0.0f) || (this.height != 0.0f) || (this.depth != 0.0f) )
			{
				xmin = Math.Min(xmin, this.originPoint.X);
				xmax = Math.Max(xmax, this.originPoint.X + width);
				ymin = Math.Min(ymin, this.originPoint.Y);
				ymax = Math.Max(ymax, this.originPoint.Y + height);
				zmin = Math.Min(zmin, this.originPoint.Z);
				zmax = Math.Max(zmax, this.originPoint.Z + depth);
			}

			Pt3D ptTmp = new Pt3D(xmin, ymin, zmin);
			float wTmp = xmax - xmin;
			float hTmp = ymax - ymin;
			float dTmp = zmax - zmin;
			// The extent is rebuilt before the child is stored, so the box already encloses the
			// child.
			EstablishExtents(ref ptTmp, wTmp, hTmp, dTmp);

			listChildren.Add(child);
		}

		// Flip X and Y - differs from SwapWidthWithHeight(). Applies to this
		// and all children.
		public override void FlipXY()
		{
			// The container is flipped first, then each child applies its own flip.
			base.FlipXY();

			// Move all children.
			for (int i=0; i<listChildren.Count; i++)
			{
				Fig3D child = (Fig3D)listChildren[i];
				child.FlipXY();
			}	
		}

		// 7/31/2018
		public override void FlipXYWithXDown(float xExtentAdj)
		{
			base.FlipXYWithXDown(xExtentAdj);

			// Move all children.
			for (int i=0; i<listChildren.Count; i++)
			{
				Fig3D child = (Fig3D)listChildren[i];
				child.FlipXYWithXDown(xExtentAdj);
			}	
		}

		// Translate the container and its contents.
		public override void Translate(ref Pt3D ptTranslation)
		{
			base.Translate(ref ptTranslation);

			// Move all children.
			for (int i=0; i<listChildren.Count; i++)
			{
				Fig3D child = (Fig3D)listChildren[i];
				child.Translate(ref ptTranslation);
			}
		}

		// Translate world 3D coordinates into 2D window coordinates.
		// Do this for container and all children.
		public override void ResolveTransform(Transform3D transformer)
		{
			for (int i=0; i<listChildren.Count; i++)
			{
				Fig3D child = (Fig3D)listChildren[i];
				// Each child must be transformed before its closest distance is measured from its
				// normalized vertices.
				child.ResolveTransform(transformer);
				child.TrackDistanceSquaredCop(child.CalculateDistanceSquaredCopMinimum(transformer));
			}

			// Sort the children, which will automatically use the closest vertex calculation.
			listChildren.Sort();

			// The container's own faces are resolved after the children.
			base.ResolveTransform(transformer);
		}

		// Draw the rectangle and its children on the specified graphics surface.
		// Draw dregardless of going towards or away.
		protected override void RenderContainedObjects(Graphics g)
		{
			// Must allow specialized derived classes to have their interiors drawn!
			for (int i=0; i<listChildren.Count; i++)
			{
				((Fig3D)listChildren[i]).Render(g);
			}
		}

		// Test whether the passed point is contained in (hit) the rectangle or its childen.
		public override HitResult3D HitTestContainedObjects(ref PointF ptTest)
		{
			HitResult3D hit = null;

			// Test children in reverse order so the last drawn child wins.
			for (int i=listChildren.Count-1; i>=0; i--)
			{
				hit = ((Fig3D)listChildren[i]).HitTest(ref ptTest);

				if (hit != null)
					break;
			}

			return hit;
		}

		/// <summary>
		/// Writes regions only for children, in reverse drawing order. The container's own faces
		/// are not written.
		/// </summary>
		public override void WriteImageMap(object appContext)
		{
			// Must allow specialized derived classes to have their interiors drawn!
			for (int i=listChildren.Count - 1; i>=0; i--)
			{
				((Fig3D)listChildren[i]).WriteImageMap(appContext);
			}
		}
	}
}
