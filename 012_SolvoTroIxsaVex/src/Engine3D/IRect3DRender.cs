using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// IRect3DRender underlies Rect3DCoop and Rect3DSingleFile; its purpose is to define expectations and, hopefully,
	///		simplify their implementation; the alternative (not used) would be to write quite redundant code in each
	///		of the two render classes;
	/// </summary>
	public interface IRect3DRender
	{
        /// <summary>
        /// Render the 3D Rect's fill into surface #surface (facing #side)
        /// </summary>
		void RenderSurfaceFill(Graphics g, PointF [] points, Surface surface, Side side);

        /// <summary>
        /// Render the 3D Rect's edges into surface #surface (facing #side)
        /// </summary>
		void RenderSurfaceLines(Graphics g, PointF [] points, Surface surface, Side side);

        /// <summary>
        /// Write a 3D Rect's imagemap information (one for each visible surface that has imagemap fill).
        /// 
        ///	No matter which surface of _this is being processed only one call to WriteImageMap will be
        ///		made, and _this will be ordered to render into all surfaces as specified in _this.arSurfaceIsIncluded;
        /// 
        ///	The mechanics of this: calling WriteImagemap will result in calling back my RenderSurfaceFill repeatedly,
        ///		once for each <area> generated; in RenderSurfaceFill this should be trapped through testing g for
        ///		being a ImageMapWrapper and convert the generic RenderSurfaceFill request into a WriteImageMap request;
        ///		as is the case with ImageMapWrapper's Graphics.AddHotspot method.
        /// </summary>
        void WriteImageMap(object appContext, PointF [] points);
	}
}
