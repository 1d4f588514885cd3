namespace SolvoTro.IxsaVex.Engine3D
{
	using System;

	public partial class Transform3D
	{
		/// <summary>
		/// Sets up the viewing coordinate system: zViewingPlane is the unit view plane normal
		/// (towards the eye), yViewingPlane the unit vector up x normal (the view's X, to the
		/// right) and xViewingPlane normal x that (the view's Y, up). No scaling or translation
		/// until a derived view sets them.
		/// </summary>
		protected void CommonInit(ref Pt3D vpn, ref Pt3D vup, ref Pt3D vrp, ref Pt3D prp, Projection projection)
		{
			Pt3D n = vpn;
			n.Unitize();
			Pt3D u;
			Pt3D.CrossProduct(vup, n, out u);
			u.Unitize();
			Pt3D v;
			Pt3D.CrossProduct(n, u, out v);

			zViewingPlane = n;
			yViewingPlane = u;
			xViewingPlane = v;
			vectorR1 = u;
			vectorR2 = v;
			vectorR3 = n;

			viewReferencePoint = vrp;
			projectionReferencePoint = prp;
			projectionType = projection;

			scalePoint = new Pt3D(1.0f, 1.0f, 1.0f);
			preTransMatrix = new Pt3D(0.0f, 0.0f, 0.0f);
			transMatrix = new Pt3D(0.0f, 0.0f, 0.0f);
		}
	}
}
