/*
 * Variant of the stratum stack whose fill step casts each owner to IRect3DRenderCoop and also
 * passes the bounding rectangle that the container returns for that surface and stratum ID.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Engine3D
{
	internal class StratumStack3DCoop : StratumStack3D
	{
		Rect3DSingleFileStratumStackCoop containerSFCoop;

		public StratumStack3DCoop( Pt3D originPoint, float width, float height, float depth, Rect3DSingleFileStratumStackCoop  containerSFCoop  ) : base( originPoint, width, height, depth )
		{
			this.containerSFCoop = containerSFCoop;
		}

        protected override void RenderSurfaceFill(Graphics graphics, PointF[] points, Surface surface, Side side, int stratumID, Object owner)
		{
			IRect3DRenderCoop rectRender = (IRect3DRenderCoop)owner;
			RectangleF bounding = containerSFCoop.GetBoundingRect( surface, stratumID );
			rectRender.RenderSurfaceFill(graphics, ref bounding, points, surface, side );
		}

	}
}
