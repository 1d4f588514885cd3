/*
 * Axis placements: Variable is 0, then Left, Right, Top and Bottom are 1 to 4.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum AxisPositionType
    {
        Variable = 0,
        Left,
        Right,
        Top,
        Bottom
    }
}
