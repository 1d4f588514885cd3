/*
 * Fits a Transform3D view of a box so that the box's projection fills a viewport rectangle. The
 * constructor centres and scales the box, then projects its eight corners to find their 2D bounds.
 * The overridden 2D step maps each projected point from those bounds into the viewport with one
 * uniform zoom, centred, with Y flipped.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	using System;
	using System.Windows.Forms;
	using System.Design;
	using System.Drawing;
	using System.Resources;

	public class Transform3DAutoSpecificView : Transform3D
	{
		private RectangleF rectViewport;
		/// <summary>
		/// Box around the projected corners, at least 1e-6 wide and high so the zoom ratios never
		/// divide by zero.
		/// </summary>
		private RectangleF boundingProjection;

		/// <summary>
		/// A view from the angles (degrees) that centres the cage on the origin, scales it by
		/// ptScale and fits the projection of its eight corners into the viewport. The eye of a
		/// perspective view stands three cage diagonals away.
		/// </summary>
		public Transform3DAutoSpecificView(float theta, float phi, float gamma, Projection projection,
			Rect3D cage, RectangleF rectViewport, Pt3D ptScale)
			: base(theta, phi, gamma, 0.0f, EyeDistance(cage, ptScale), projection)
		{
			this.rectViewport = rectViewport;
			Pt3D origin = cage.GetOrigin();
			preTransMatrix = new Pt3D(-(origin.X + cage.GetWidth() / 2), -(origin.Y + cage.GetHeight() / 2),
				-(origin.Z + cage.GetDepth() / 2));
			scalePoint = ptScale;

			float minX = float.MaxValue, minY = float.MaxValue, maxX = float.MinValue, maxY = float.MinValue;
			// Bits 0, 1 and 2 of i pick width, height and depth, so i = 5 is the corner (origin.X
			// + width, origin.Y, origin.Z + depth).
			for (int i = 0; i < 8; i++)
			{
				Pt3D corner = new Pt3D(origin.X + ((i & 1) != 0 ? cage.GetWidth() : 0),
					origin.Y + ((i & 2) != 0 ? cage.GetHeight() : 0),
					origin.Z + ((i & 4) != 0 ? cage.GetDepth() : 0));
				PointF p;
				TransformWC3DToVRC3D(ref corner);
				// The protected projections are called directly, because the override needs
				// boundingProjection, which is not set until this loop ends.
				if (projectionType == Projection.Perspective)
					TransformToVRC2dPerspective(ref corner, out p);
				else
					TransformToVRC2dAxonometric(ref corner, out p);
				minX = Math.Min(minX, p.X); maxX = Math.Max(maxX, p.X);
				minY = Math.Min(minY, p.Y); maxY = Math.Max(maxY, p.Y);
			}
			boundingProjection = new RectangleF(minX, minY, Math.Max(maxX - minX, 1e-6f), Math.Max(maxY - minY, 1e-6f));
		}

		/// <summary>
		/// Static because it runs inside the base constructor call; a scaled 2 by 3 by 6 box has a
		/// diagonal of 7, which gives 22.
		/// </summary>
		private static float EyeDistance(Rect3D cage, Pt3D ptScale)
		{
			float w = cage.GetWidth() * ptScale.X, h = cage.GetHeight() * ptScale.Y, d = cage.GetDepth() * ptScale.Z;
			return 3.0f * (float)Math.Sqrt(w * w + h * h + d * d) + 1.0f;
		}

		public override void TransformVRC3DToVRC2d(ref Pt3D ptSrc, out PointF ptDest)
		{
			PointF[] vrcPt = new PointF[1];

			if (projectionType == Projection.Perspective)
				TransformToVRC2dPerspective(ref ptSrc, out vrcPt[0]);
			else
				TransformToVRC2dAxonometric(ref ptSrc, out vrcPt[0]);


				float viewMultX = rectViewport.Width / boundingProjection.Width;
				float viewMultY = rectViewport.Height / boundingProjection.Height;

				// The smaller ratio keeps both axes inside the viewport, and the other axis gets
				// half its leftover space as padding; a 200 by 100 viewport with 10 by 10 bounds
				// gives zoom 10 and PadX 50.
				float zoom = Math.Min(viewMultX, viewMultY);

				float PadX = 0.0f;
				float PadY = 0.0f;
				if (viewMultX > viewMultY)
					PadX = ( rectViewport.Width - 
						( zoom * (boundingProjection.Width)) ) / 2;
				else
					PadY = ( rectViewport.Height - 
						( zoom * (boundingProjection.Height)) ) / 2;



					ptDest = new PointF(0,0);
					ptDest.X = (zoom * (vrcPt[0].X - boundingProjection.Left)) 
						+ rectViewport.X + PadX;
					// Y is flipped so that a larger projected Y draws higher; with the numbers
					// above, the viewport at (0, 0) and the bounds at (-5, -5), the point (0, 0)
					// lands at (100, 50), the centre.
					ptDest.Y = rectViewport.Height - (zoom * (vrcPt[0].Y - boundingProjection.Top)) 
						+ rectViewport.Y - PadY;
		}

	}
}
