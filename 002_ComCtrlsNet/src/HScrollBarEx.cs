using System.Windows.Forms;

namespace ComCtrlsNet
{
	/// <summary>
	/// The horizontal scroll bar of the grid's scroll control; it never takes the focus.
	/// </summary>
	public class HScrollBarEx : HScrollBar
	{
		public HScrollBarEx()
		{
			SetStyle(ControlStyles.Selectable, false);
		}
	}
}
