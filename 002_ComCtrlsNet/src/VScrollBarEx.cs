using System.Windows.Forms;

namespace ComCtrlsNet
{
	/// <summary>
	/// The vertical scroll bar of the grid's scroll control; it never takes the focus.
	/// </summary>
	public class VScrollBarEx : VScrollBar
	{
		public VScrollBarEx()
		{
			SetStyle(ControlStyles.Selectable, false);
		}
	}
}
