/*
 * Polar axis placement, Left at 0 through Bottom at 3, with no Variable member.
 */
namespace SolvoTro.IxsaVex.Charting
{
	public enum PolarAxisPositionType
	{
		Left = 0,
		Right,
		Top,
		Bottom
	}
}
