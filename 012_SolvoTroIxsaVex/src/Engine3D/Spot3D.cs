using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Spot3D.
	/// </summary>
	public class Spot3D : Fig3D
	{
		internal Pt3D originNorPoint;

		internal PointF originViewPoint;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The spot's owner.</param>
		/// <param name="originPoint">The spot's origin as Pt3D.</param>
		public Spot3D(Object owner, Pt3D originPoint) :
			base(owner, originPoint)
		{
		}

		/// <summary>
		/// Flip X & Y for converting sectioning from x-axis oriented direction to y-axis oriented direction.
		/// </summary>
		public override void FlipXY()
		{
			float temp = this.originPoint.X;	// swap x with y
			this.originPoint.X = this.originPoint.Y;
			this.originPoint.Y = temp;
		}

		/// <summary>
		/// Flip X & Y for converting sectioning from x-axis oriented direction to y-axis oriented direction,
		/// with x down.  Subtract the current value of x from xExtentAdj for the
		/// translated origin.
		/// </summary>
		public override void FlipXYWithXDown(float xExtentAdj)
		{
			float temp = xExtentAdj - this.originPoint.X;	// swap x with y
			this.originPoint.X = this.originPoint.Y;
			this.originPoint.Y = temp;
		}

		/// <summary>
		/// Translate this spot3d by ptTranslation (const).
		/// </summary>
		/// <param name="ptTranslation"></param>
		public override void Translate(ref Pt3D ptTranslation)
		{
			this.originPoint.Translate(ref ptTranslation);
		}

		/// <summary>
		/// Resolve the VRC counterparts for the rect3d given transformer.
		/// </summary>
		/// <param name="transformer"></param>
		public override void ResolveTransform(Transform3D transformer)
		{
			// Both cached points change only here; rendering and hit testing read the values from
			// the last resolve.
			transformer.TransformWC3DToVRC3D(ref originPoint, out originNorPoint);
			transformer.TransformVRC3DToVRC2d(ref originNorPoint, out originViewPoint);
		}

		/// <summary>
		/// Calculate ProjectionDistanceSquared MIN COP MOVE for a vertex, for each two points that make
		/// up a line comprising an edge of a Rect3D0.
		/// </summary>
		/// <param name="transformer">responsible for calculating ProjectionDistanceSquared MIN COP MOVE.</param>
		public override float CalculateDistanceSquaredCopMinimum(Transform3D transformer)
		{
			float distanceSquared = transformer.ProjectionDistanceSquared(ref this.originNorPoint);

			return distanceSquared;
		}

		/// <summary>
		/// Render a spot on a graphics device.
		/// </summary>
		/// <param name="g"></param>
		public override void Render(System.Drawing.Graphics g)
		{
			ISpot3D owner = (ISpot3D)this.owner;

			owner.Render(g, ref this.originViewPoint);
		}

		/// <summary>
		/// Determine if ptText is within the space able to store the spot.
		/// </summary>
		/// <param name="ptTest"></param>
		/// <returns>null if there is no hit, else the spot.</returns>
		public override HitResult3D HitTest(ref System.Drawing.PointF ptTest)
		{
			HitResult3D result = null;
			ISpot3D owner = (ISpot3D)this.owner;

			RectangleF rectBoundary;

			owner.GetBoundingRect(ref this.originViewPoint, out rectBoundary);

			// The cheap bounding-box check runs first, and the owner's precise test runs only
			// inside it.
			if (rectBoundary.Contains(ptTest))
			{
				result = owner.HitTest(ref this.originViewPoint, ref ptTest);
			}

			return result;
		}		

		/// <summary>
		/// Write the spot's image map pixels.
		/// </summary>
		/// <param name="appContext">context which writes image map instructions</param>
		public override void WriteImageMap(Object appContext)
		{
			ISpot3D owner = (ISpot3D)this.owner;

			owner.WriteImageMap(appContext, ref this.originViewPoint);
		}
	}
}
