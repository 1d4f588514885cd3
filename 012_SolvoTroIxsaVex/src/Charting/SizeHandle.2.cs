/*
 * Eight resize handles, clockwise from UpperLeft at 0, then None at 8.
 */
namespace SolvoTro.IxsaVex.Charting
{
	public enum SizeHandle
	{
		UpperLeft = 0,
        Top,
        UpperRight,
        Right,
        LowerRight,
        Bottom,
        LowerLeft,
        Left,
		None
	}
}
