namespace SolvoTro.IxsaVex.Engine3D
{
	using System;
	using System.Windows.Forms;
	using System.Design;
	using System.Drawing;
	using System.Resources;

	/// <summary>
	/// Scales projected points so the bounding projection fits the viewport with its aspect ratio
	/// kept and the spare space centred.
	/// </summary>
	public class Transform3DAutoSpecificView : Transform3D
	{
		private RectangleF rectViewport;
		private RectangleF boundingProjection;

		public override void TransformVRC3DToVRC2d(ref Pt3D ptSrc, out PointF ptDest)
		{
			PointF[] vrcPt = new PointF[1];

			if (projectionType == Projection.Perspective)
				TransformToVRC2dPerspective(ref ptSrc, out vrcPt[0]);
			else
				TransformToVRC2dAxonometric(ref ptSrc, out vrcPt[0]);


				float viewMultX = rectViewport.Width / boundingProjection.Width;
				float viewMultY = rectViewport.Height / boundingProjection.Height;

				// The smaller ratio wins so that both dimensions fit; a 200x100 viewport with
				// 10x10 bounds gives zoom 10.
				float zoom = Math.Min(viewMultX, viewMultY);

				float PadX = 0.0f;
				float PadY = 0.0f;
				// Only the axis with slack is padded: in the example above PadX = (200 - 10*10)/2
				// = 50 and PadY stays 0.
				if (viewMultX > viewMultY)
					PadX = ( rectViewport.Width - 
						( zoom * (boundingProjection.Width)) ) / 2;
				else
					PadY = ( rectViewport.Height - 
						( zoom * (boundingProjection.Height)) ) / 2;



					ptDest = new PointF(0,0);
					ptDest.X = (zoom * (vrcPt[0].X - boundingProjection.Left)) 
						+ rectViewport.X + PadX;
					// Screen Y grows downward, so the value is taken from the viewport height to
					// turn projected Y upright.
					ptDest.Y = rectViewport.Height - (zoom * (vrcPt[0].Y - boundingProjection.Top)) 
						+ rectViewport.Y - PadY;
		}

	}
}
