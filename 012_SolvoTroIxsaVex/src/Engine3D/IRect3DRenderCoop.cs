using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Coop renderers take a bounding rect by reference so an image map write can tell which nested
	/// rect is the one being drawn now, e.g. a 5x5 inside a 10x5 inside a 10x10.
	/// </summary>
	public interface IRect3DRenderCoop
	{
        /// <summary>
        /// An IRect3DWrapper may perform an image map write, in which case comparison with rectBounding
        /// determines which image map hotspot (e.g. <area shape=poly coords="...">) fragment will be produced;
        /// eg: given a rect 10x10 a second rect 10x5 is <b><i>a</i></b> bounding rect (the first being currently partially rendered), and
        /// a third 5x5 is a bounding rect as well; for <area shape=poly coords="..."> we are only interested in the third, since the second is
        /// not currently drawing;
        /// </summary>
        void RenderSurfaceFill(Graphics g, ref RectangleF rectBounding, PointF [] points, Surface surface, Side side);
	}
}
