using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The handle a user can use to size the chart with.
	/// </summary>
	public enum SizeHandle
	{
		/// <summary>
		/// None is -1 so that values 0 to 7 index the SizeHandles path array directly.
		/// </summary>
		None = -1,
		UpperLeft = 0,
		UpperRight = 1,
		LowerRight = 2,
		LowerLeft = 3,
		Top = 4,
		Bottom = 5,
		Right = 6,
		Left = 7
	}
}
