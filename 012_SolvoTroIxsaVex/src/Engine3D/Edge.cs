/*
 * Twelve box edges numbered 0 to 11: four bottom edges, then four vertical edges, then four top
 * edges.
 */
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Engine3D
{
    public enum Edge
    {
        BottomBack = 0,
        BottomRight = 1,
        BottomFront = 2,
        BottomLeft = 3,
        BackLeft = 4,
        BackRight = 5,
        FrontRight = 6,
        FrontLeft = 7,
        TopBack = 8,
        TopRight = 9,
        TopFront = 10,
        TopLeft = 11
    }
}
