/*
 * Button state, either None (0), Up (1) or Down (2).
 */
namespace SolvoTro.IxsaVex.Charting
{
	public enum ButtonState
	{
		None = 0,
		Up,
		Down
	}
}
