/*
 * Wraps a Rect3DClosestVertex in a bar marker whose public constructor excludes all six surfaces.
 * The other members only cast rect3D to Rect3DClosestVertex and forward to it: adding children,
 * encompassing them, translating, and the two XY flips. How children and flips change the geometry
 * is therefore decided by the rect, not by this marker.
 */
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Overrides FlipXY and FlipXYWithXDown from Marker3DBar so that a flip acts on the wrapped
    /// rect.
    /// </summary>
    public class Marker3DClosestVertex : Marker3DBar
    {
        // **************************************************************
        // Constructor
        // **************************************************************

        public Marker3DClosestVertex(Pt3D originPoint, float width, float height,
                                     float depth) : base()
        {
            // The Add, Translate and flip methods all cast rect3D to this type. The protected
            // constructor sets no rect, so a derived class using it must supply one.
            rect3D = new Rect3DClosestVertex(this, originPoint, width, height, depth);

            // Set attributes 
            IncludeSurface(Surface.Right, false);
            IncludeSurface(Surface.Front, false);
            IncludeSurface(Surface.Back, false);
            IncludeSurface(Surface.Bottom, false);
            IncludeSurface(Surface.Left, false);
            IncludeSurface(Surface.Top, false);
        }

        // **************************************************************
        // Protected Constructor: none
        // **************************************************************
        protected Marker3DClosestVertex() : base()
        {

        }

        // **************************************************************
        // Add
        // **************************************************************
        public void Add(Fig3D child)
        {
            ((Rect3DClosestVertex) rect3D).Add(child);
        }

        // **************************************************************
        // Add Encompass (bigger)
        // **************************************************************
        public void AddEncompass(Fig3D child)
        {
            ((Rect3DClosestVertex) rect3D).AddEncompass(child);
        }

        // **************************************************************
        // Translate a ref Pt3D
        // **************************************************************
        public void Translate(ref Pt3D ptTranslation)
        {
            ((Rect3DClosestVertex) rect3D).Translate(ref ptTranslation);
        }

        // **************************************************************
        // Flip XY
        // **************************************************************
        public override void FlipXY()
        {
            ((Rect3DClosestVertex) rect3D).FlipXY();
        }

        // **************************************************************
        // Flip XY
        // **************************************************************
        public override void FlipXYWithXDown(float xExtentAdj)
        {
            ((Rect3DClosestVertex) rect3D).FlipXYWithXDown(xExtentAdj);
        }
    }
}
