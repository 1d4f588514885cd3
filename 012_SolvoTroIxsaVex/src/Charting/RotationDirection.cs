/*
 * Rotation sense, either Clockwise (0) or CounterClockwise (1).
 */
namespace SolvoTro.IxsaVex.Charting
{
	public enum RotationDirection
	{
		Clockwise = 0,
		CounterClockwise = 1
	}
}
