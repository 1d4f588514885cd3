using System;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Value type, so assigning or passing a Pt3D by value copies it, and mutating members on a
	/// copy leaves the source unchanged.
	/// </summary>
	public struct Pt3D
	{
		// Property storage.
		float
			propX, propY, propZ;

		public float X
		{
			get
			{
				return propX;
			}

			set
			{
				propX = value;
			}
		}

		public float Y
		{
			get
			{
				return propY;
			}

			set
			{
				propY = value;
			}
		}

		public float Z
		{
			get
			{
				return propZ;
			}

			set
			{
				propZ = value;
			}
		}

		// Set x, y, and z the same value.
		public Pt3D(float all)
		{
			propX = all; propY = all; propZ = all;
		}

		// Initialize with the values provided.
		public Pt3D(float x, float y, float z)
		{
			this.propX = x;
			this.propY = y;
			this.propZ = z;
		}

		// Clone.
		public Pt3D(Pt3D pt3D)
		{
			this.propX = pt3D.X;
			this.propY = pt3D.Y;
			this.propZ = pt3D.Z;
		}

		// Set the values to those of the passed point.
		public void Assignment(Pt3D pt3D)
		{
			this.propX = pt3D.X;
			this.propY = pt3D.Y;
			this.propZ = pt3D.Z;
		}

		// Is it equal to another point?
		public bool IsEqualTo(ref Pt3D pt)
		{
			bool bEqual = false;

			// Exact float comparison with no tolerance, so values that differ only by rounding
			// compare unequal.
			if( this.X == pt.X && this.Y == pt.Y && this.Z == pt.Z  )
				bEqual = true;

			return bEqual;
		}

		// A static method which returns the vector difference.
		public static Pt3D Subtract(ref Pt3D ptA, ref Pt3D ptB)
		{
			// Returns ptA minus ptB, the vector pointing from B to A.
			Pt3D pt = new Pt3D(ptA.X - ptB.X, ptA.Y - ptB.Y, ptA.Z - ptB.Z);

			return pt;
		}

		// Translate the point using a translation vector.
		public void Translate(ref Pt3D ptTranslation)
		{
			this.X += ptTranslation.X;
			this.Y += ptTranslation.Y;
			this.Z += ptTranslation.Z;
		}

		// Unitize this point vector.
		public void Unitize()
		{
			float len;

			// A zero-length vector makes len zero, and every component then becomes NaN.
			len = (float)Math.Sqrt( Math.Pow(this.X,2) + Math.Pow(this.Y,2) + Math.Pow(this.Z,2) );

			this.X /= len;
			this.Y /= len;
			this.Z /= len;
		}

		// A static method which returns the cross product.
		// Let V and W be 3D vectors as follows:
		// V = ( vx, vy, vz ) -> vx*i + vy*j + vz*k
		// W = ( wx, wy, wz ) -> wx*i + wy*j + wz*k
		// then VxW = ( vy*wz - vz*wy, vz*wx - vx*wz, vx*wy - vy*wx )
		// The vector returns is the cross product (a perpendicular vector).
		public static void CrossProduct(Pt3D v, Pt3D w, out Pt3D cp)
		{
			// An out parameter must be assigned before its members can be set.
			cp = new Pt3D(0.0f,0.0f,0.0f);

			cp.X = v.Y * w.Z - v.Z * w.Y;
			cp.Y = v.Z * w.X - v.X * w.Z;
			cp.Z = v.X * w.Y - v.Y * w.X;
		}

		// Find a surface normal as a cross product given vertices of a polygon.
		// IMPORTANT - polygon vertices must be in the order of the 
		// direct connections. Connecting A to B and then C is not a reliable method.
		// In other words, specify the vertices going around the polygon, rather than
		// from the common vertex in a star shape.
		public static void CrossProductVertices(
			ref Pt3D vertexCommon, ref Pt3D vertexA, ref Pt3D vertexB, out Pt3D cp)
		{
			// Both edges start at the common vertex. Swapping vertexA and vertexB reverses the
			// sign of the resulting normal.
			Pt3D ptVertexCommonToA = Pt3D.Subtract(ref vertexA, ref vertexCommon);
			Pt3D ptVertexCommonToB = Pt3D.Subtract(ref vertexB, ref vertexCommon);

			CrossProduct(ptVertexCommonToA,ptVertexCommonToB, out cp);
		}

		// This is faster than calculating the distance.
		public static float DistanceSquared(Pt3D v, Pt3D w)
		{
			float dr;

			// Example: (1,2,3) and (4,6,3) give 9 + 16 + 0 = 25, with no square root taken.
			dr = (v.X-w.X)*(v.X-w.X)
				+ (v.Y-w.Y)*(v.Y-w.Y)
				+ (v.Z-w.Z)*(v.Z-w.Z);

			return dr;
		}

		// A static method which returns the dot product.
		public static float DotProduct(Pt3D v, Pt3D w)
		{
			float dv;

			dv = v.X*w.X + v.Y*w.Y + v.Z*w.Z;

			return dv;
		}

		/* Produce a point on the unit circle
         *
         * Produce the point on the unit circle given spherical coordinates theta and
         * phi in radians.
         *
         * Parameters:
         *	v		-	Point including the returned value.
         *	thetaRads	-	Scalar value for theta in rads.
         *  phiRads     -   Scalar value for phi in rads.
         *
         * Returns:
         *	As a side effect changes the point parameter.
         */
		public void PolarToUnitVector(float thetaRads, float phiRads)
		{
			// Near phi = pi/2, tan(phi) grows without bound, so within 0.01 rad the result is
			// fixed to straight up.
			if( Math.Abs(Math.PI/2.0f - phiRads) < 0.01f )
			{
				this.X = 0.0f;
				this.Y = 1.0f;
				this.Z = 0.0f;
				return;
			}

			// Same guard at 3pi/2, where the result is fixed to straight down.
			if( Math.Abs(3.0f*Math.PI/2.0f - phiRads) < 0.01f )
			{
				this.X = 0.0f;
				this.Y = -1.0f;
				this.Z = 0.0f;
				return;
			}

			this.X = (float)Math.Sin(thetaRads);
			// Y holds tan(phi) before unitizing. Example: theta 0 and phi pi/4 give (0,1,1), which
			// unitizes to about (0,0.707,0.707).
			this.Y = (float)(Math.Sin(phiRads)/Math.Cos(phiRads));
			this.Z = (float)Math.Cos(thetaRads);

			this.Unitize();
		}

		/* Rotate point about z-axis by specified angle in radians
         *
         * Rotate the point about the z-axis by the specified angle in radians -
         * counterclockwise is positive rotation.
         *
         * Parameters:
         *	v		-	Point including the returned value.
         *	alphaRads	-	Scalar value for theta in rads.
         *
         * Returns:
         *	As a side effect changes the point parameter.
         */
		public void RotateAboutZAxis(float alphaRads)
		{
			// The original is copied first because X is overwritten before Y is computed from it.
			// Example: (1,0,0) rotated by pi/2 gives about (0,1,0).
			Pt3D vOriginal = this;

			this.X = (float)( vOriginal.X*Math.Cos(alphaRads) - vOriginal.Y*Math.Sin(alphaRads));
			this.Y = (float)( vOriginal.X*Math.Sin(alphaRads) + vOriginal.Y*Math.Cos(alphaRads));
			this.Z = vOriginal.Z;
		}

		/* Rotate point about y-axis by specified angle in radians
         *
         * Rotate the point about the y-axis by the specified angle in radians -
         * counterclockwise is positive rotation.
         *
         * Parameters:
         *	v		-	Point including the returned value.
         *	thetaRads	-	Scalar value for theta in rads.
         *
         * Returns:
         *	As a side effect changes the point parameter.
         */
		public void RotateAboutYAxis(float thetaRads)
		{
			// A copy of the original is needed so that Z uses the unrotated X.
			Pt3D vOriginal = this;

			this.X = (float)(  vOriginal.X*Math.Cos(thetaRads) + vOriginal.Z*Math.Sin(thetaRads));
			this.Y = vOriginal.Y;
			this.Z = (float)( -vOriginal.X*Math.Sin(thetaRads) + vOriginal.Z*Math.Cos(thetaRads));
		}
	
		/* Rotate point about x-axis by specified angle in radians
         *
         * Rotate the point about the x-axis by the specified angle in radians -
         * counterclockwise is positive rotation.
         *
         * Parameters:
         *	v		-	Point including the returned value.
         *	phiRads	-	Scalar value for theta in rads.
         *
         * Returns:
         *	As a side effect changes the point parameter.
         */
		public void RotateAboutXAxis(float phiRads)
		{
			// A copy of the original is needed so that Z uses the unrotated Y.
			Pt3D vOriginal = this;

			this.X = vOriginal.X;
			this.Y = (float)( vOriginal.Y*Math.Cos(phiRads) - vOriginal.Z*Math.Sin(phiRads));
			this.Z = (float)( vOriginal.Y*Math.Sin(phiRads) + vOriginal.Z*Math.Cos(phiRads));
		}
	}
}
