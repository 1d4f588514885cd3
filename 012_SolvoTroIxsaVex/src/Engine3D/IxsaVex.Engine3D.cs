/*
 * Maps world coordinates into a viewing frame and projects them to 2D, for either a perspective or
 * an axonometric view. The constructor builds a view-plane normal and an up vector from three
 * angles given in degrees, and passes them, with a view reference point and an eye point, on to
 * CommonInit. A point then goes through a translate, a per-axis scale, a second translate and a
 * three-row rotation, and finally through the projection chosen by projectionType. The 2D step is
 * virtual, so TransformWC3DToVRC2d picks up any subclass override.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	using System;
	using System.Windows.Forms;
	using System.Design;
	using System.Drawing;
	using System.Resources;

	public partial class Transform3D
	{
		/// <summary>
		/// Rows of the rotation in TransformWC3DToVRC3DWithoutTranslation: the result's Z comes
		/// from this row, its X from yViewingPlane and its Y from xViewingPlane.
		/// </summary>
		internal Pt3D zViewingPlane;
		internal Pt3D yViewingPlane;
		internal Pt3D xViewingPlane;
		internal Pt3D vectorR1;
		internal Pt3D vectorR2;
		internal Pt3D vectorR3;
		/// <summary>
		/// Per-axis scale, applied after preTransMatrix is added and before transMatrix is added.
		/// </summary>
		internal Pt3D scalePoint;
		internal Pt3D preTransMatrix;
		internal Pt3D viewReferencePoint;
		/// <summary>
		/// Eye point; its Z is the depth at and beyond which perspective projection returns the
		/// fixed off-screen pair.
		/// </summary>
		internal Pt3D projectionReferencePoint;
		internal Pt3D transMatrix;
		internal Projection projectionType;

		//
		// Ctor
		//
		public Transform3D(float theta, float phi,
			float alpha, float distanceVrp, float distancePrp, Projection projection)
		{
			float thetaRad = theta * (float) (Math.PI / 180.0); // convert to radians
			float phiRad = phi * (float) (Math.PI / 180.0);
			float alphaRad = alpha * (float) (Math.PI / 180.0);
			Pt3D vpn = new Pt3D(0.0f, 0.0f, 0.0f);
			vpn.PolarToUnitVector(thetaRad, phiRad);

			// For phi strictly between 90 and 270 degrees the normal is reversed, and the +Y up
			// vector chosen below is reversed over the same range.
			if (phi > 90 && phi < 270 )
			{
				vpn.X = -vpn.X;
				vpn.Y = -vpn.Y;
				vpn.Z = -vpn.Z;
			}


			Pt3D vup;
			// sin(pi/2 + phi) equals cos(phi), so +Y is used as up only when phi is within 60
			// degrees of 0 or 180; phi = 30 gives 0.87 and takes this branch, while phi = 80 gives
			// 0.17 and builds up from a cross product instead.
			if (Math.Abs(Math.Sin((float) (Math.PI/2.0 + phiRad))) > .5) 
			{
				vup = new Pt3D (0.0f, 1.0f, 0.0f);
				if (phi > 90 && phi < 270 )
				{
					vup.X = -vup.X;
					vup.Y = -vup.Y;
					vup.Z = -vup.Z;
				}

			}
			else 
			{	
				// Horizontal vector at right angles to the theta direction in the XZ plane;
				// crossing it with the normal gives an up vector that stays defined when the
				// normal lies near the Y axis.
				Pt3D aux = new Pt3D ((float) Math.Cos(thetaRad), 0.0f, 
					(float) -Math.Sin(thetaRad));
				Pt3D.CrossProduct(vpn, aux, out vup);
				vup.Unitize();
			}

			// Align the view with the normal in preperation for the view plane. 

			vup.RotateAboutYAxis(- thetaRad);
			// Taken together, the five rotations turn the up vector by alpha about the axis that
			// the first two rotations carry onto Z, because the X and Y turns are undone in
			// reverse order; alpha therefore acts as a roll.
			vup.RotateAboutXAxis(phiRad);
			vup.RotateAboutZAxis(alphaRad);

			// Undo the rotations done in preparation for the view plane
			vup.RotateAboutXAxis(-phiRad);
			vup.RotateAboutYAxis(thetaRad);

			// Calculate the points needed to generate the matrixes
			Pt3D VRP = vpn;
			// The view reference point lies along the normal at distanceVrp, while the eye point
			// sits on the frame's Z axis at distancePrp.
			VRP.X = VRP.X * distanceVrp;
			VRP.Y = VRP.Y * distanceVrp;
			VRP.Z = VRP.Z * distanceVrp;
			Pt3D PRP = new Pt3D (0.0f, 0.0f, distancePrp);
			CommonInit (ref vpn, ref vup, ref VRP, ref PRP, projection);

		}


		public Projection GetProjectionType()
		{
			return projectionType;
		}

		/// <summary>
		/// Perspective gives the squared distance to the eye; otherwise only Z squared is used, as
		/// for a viewer infinitely far along Z.
		/// </summary>
		public float ProjectionDistanceSquared(ref Pt3D pt)
		{
			float distSq;

			if (projectionType == Projection.Perspective)
				distSq = Pt3D.DistanceSquared (pt, projectionReferencePoint);
			else
				distSq = (pt.Z) * (pt.Z);
		
			return distSq;
		}
		
		public float ProjectionDotProduct(ref Pt3D pt)
		{
			float dotPrd;
			// In the axonometric case this is Z squared, the same value that
			// ProjectionDistanceSquared returns.
			if (projectionType == Projection.Perspective)
				dotPrd = Pt3D.DotProduct(pt, projectionReferencePoint);
			else
				dotPrd = (pt.Z) * (pt.Z);
			return dotPrd;
		}
		
		public Pt3D ProjectionVector(ref Pt3D pt)
		{
			Pt3D vector;

			// Perspective rays run from the eye to the point; axonometric rays all share the
			// direction (0, 0, -1).
			if (projectionType == Projection.Perspective)
				vector = Pt3D.Subtract (ref pt, ref projectionReferencePoint);
			else
				vector = new Pt3D (0.0f, 0.0f, -1.0f);

			return vector;
		}


		public void TransformWC3DToVRC3D(ref Pt3D pt)
		{
			Pt3D tempPt;
			// The result goes to a local first and is then copied into pt.
			TransformWC3DToVRC3D (ref pt, out tempPt);
			pt = tempPt;
		}
		
		public void TransformWC3DToVRC3D(ref Pt3D ptSrc, out Pt3D ptDest)
		{
			// Order is translate by preTransMatrix, scale by scalePoint, translate by transMatrix,
			// then rotate; with preTrans (-1, -1, -1), scale (2, 2, 2) and a zero transMatrix, the
			// point (3, 1, 1) becomes (4, 0, 0) before rotation.
			Pt3D temp = new Pt3D (ptSrc.X + preTransMatrix.X, 
				ptSrc.Y + preTransMatrix.Y, ptSrc.Z + preTransMatrix.Z);
			temp.X = temp.X * scalePoint.X;
			temp.Y = temp.Y * scalePoint.Y;
			temp.Z = temp.Z * scalePoint.Z;
			temp.X = temp.X + transMatrix.X;
			temp.Y = temp.Y + transMatrix.Y;
			temp.Z = temp.Z + transMatrix.Z;

			TransformWC3DToVRC3DWithoutTranslation(ref temp, out ptDest);
		}

		/// <summary>
		/// Perform rotation only, leaving off translation and scaling.  
		/// This method is used when performing the transformation on existing 3D coordinates, 
		/// where the only transformation left is to rotate according to the current 3D viewing 
		/// parameters.  
		/// </summary>
		public void TransformWC3DToVRC3DWithoutTranslation(ref Pt3D ptSrc, out Pt3D ptDest)
		{
			ptDest= new Pt3D (0.0f, 0.0f, 0.0f);
			// Each output is the dot product of the source with one viewing-plane row; no
			// translation is applied here.
			ptDest.X = yViewingPlane.X * (ptSrc.X) + yViewingPlane.Y * (ptSrc.Y) + yViewingPlane.Z * (ptSrc.Z);
			ptDest.Y = xViewingPlane.X * (ptSrc.X) + xViewingPlane.Y * (ptSrc.Y) + xViewingPlane.Z * (ptSrc.Z);
			ptDest.Z = zViewingPlane.X * (ptSrc.X) + zViewingPlane.Y * (ptSrc.Y) + zViewingPlane.Z * (ptSrc.Z);

		}


		public void TransformWC3DToVRC2d(ref Pt3D ptSrc, out PointF ptDest)
		{
			Pt3D temp = ptSrc;

			// Goes through the virtual TransformVRC3DToVRC2d, so a subclass's viewport fitting is
			// applied.
			TransformWC3DToVRC3D (ref temp);
			TransformVRC3DToVRC2d (ref temp, out ptDest);
		}

		public virtual void TransformVRC3DToVRC2d(ref Pt3D ptSrc, out PointF ptDest)
		{
			if (projectionType == Projection.Perspective)
				TransformToVRC2dPerspective (ref ptSrc, out ptDest);
			else
				TransformToVRC2dAxonometric(ref ptSrc, out ptDest);
		}


		protected void TransformToVRC2dAxonometric (ref Pt3D ptSrc, out PointF ptDest)
		{
			PointF tmpPt;
			tmpPt = new PointF ();
			// Orthographic projection: Z is dropped.
			tmpPt.X = ptSrc.X;
			tmpPt.Y = ptSrc.Y;
			ptDest = tmpPt;
		}

		protected void TransformToVRC2dPerspective (ref Pt3D ptSrc, out PointF ptDest)
		{
			PointF tmpPt;
			tmpPt = new PointF ();

			// A point at or behind the eye's depth gets the fixed pair -99999.9 instead of a
			// division by zero or by a negative depth.
			if (ptSrc.Z >= projectionReferencePoint.Z)
			{
				tmpPt.X = -99999.9f;
				tmpPt.Y = -99999.9f;
			}
			else
			{
				// Similar triangles onto the plane Z = 0: with the eye at (0, 0, 10), the point
				// (2, 4, 5) maps to (4, 8), and any point with Z = 0 maps to itself.
				tmpPt.X = (ptSrc.X - projectionReferencePoint.X) * projectionReferencePoint.Z /
					(projectionReferencePoint.Z - ptSrc.Z) + projectionReferencePoint.X;
                
				tmpPt.Y = (ptSrc.Y - projectionReferencePoint.Y) * projectionReferencePoint.Z /
					(projectionReferencePoint.Z - ptSrc.Z) + projectionReferencePoint.Y;
			}
			ptDest = tmpPt;


		}



	}
}
