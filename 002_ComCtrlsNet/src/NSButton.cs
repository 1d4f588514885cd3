namespace ComCtrlsNet
{
	using System.Windows.Forms;

	/// <summary>
	/// Summary description for NSButton.
	/// </summary>
	public class NSButton : Button
	{
		/// <summary>
		/// The button cannot take focus, so clicking it leaves focus on the current control.
		/// </summary>
		public NSButton()
		{
			this.SetStyle(ControlStyles.Selectable, false);
		}
	}
}
