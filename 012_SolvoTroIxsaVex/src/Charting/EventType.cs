/*
 * Mouse event kinds, with None as the first member and default value, 0.
 */
namespace SolvoTro.IxsaVex.Charting
{
	public enum EventType
	{
		None,
		MouseClick,
		MouseMove,
		MouseHover,
		MouseWheel
	}
}
