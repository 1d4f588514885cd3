using System.Windows.Forms;

namespace ComCtrlsNet
{
	/// <summary>
	/// The combo box the grid's combo cell editors are built on.
	/// </summary>
	public class ComboBoxEx : ComboBox
	{
		public ComboBoxEx()
		{
		}
	}
}
