using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
    /// <summary>
    /// Objects drawn at a given 2D spot; all members take that spot by reference.
    /// </summary>
    public interface ISpot3D
    {
        /// <summary>
        /// Return the object's bounding rect in absolute 2D coordinates when positioned at ptSpot; this function is required
        /// so that communications.ISpot3DController.getBoundingRect may be effected;
        /// </summary>
        void GetBoundingRect(ref PointF ptSpot, out RectangleF rectBounding);

		void Render(Graphics g, ref PointF ptSpot);

        /// <summary>
        /// Attempt to apply ptTest to the absolute 2D space containing this object as seen positioned at ptSpot; 
        ///  return { hit; ptTest/z }. This function has two purposes: to detect hits in the 2D world,
        ///  and (where applicable) to detect hit z-coordinates; The latter function is required for the
        ///  3D picking service (z-coordinate estimation).
        /// </summary>
        HitResult3D HitTest(ref PointF ptSpot, ref PointF ptTest);

        /// <summary>
        /// Write an imagemap feature for _this, positioned at ptSpot;
        /// </summary>
		void WriteImageMap(object appContext, ref PointF ptSpot);
	}
}
