using System;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// Commands of the menu service that the tool windows call and the core's menu service does
	/// not hold.
	/// </summary>
	public static class MenuServiceProviderExtensions
	{
		/// <summary>
		/// Edit/Copy: copies the selected text of the focused control of the main window, or the data
		/// object of a data source (what a drag of its selection carries).
		/// </summary>
		public static void OnCopyItem(this MenuServiceProvider menuService, object sender, EventArgs e)
		{
			Control control = sender as Control;
			Form form = control != null ? control.FindForm() : CServiceManager.Instance.Parent;
			Control focused = form;
			while (focused is ContainerControl && ((ContainerControl)focused).ActiveControl != null)
				focused = ((ContainerControl)focused).ActiveControl;
			if (focused is TextBoxBase)
				((TextBoxBase)focused).Copy();
			else if (focused is IDataSourceControl)
			{
				DataObject data = ((IDataSourceControl)focused).CreateDataObject(DragDropEffects.Copy);
				if (data != null)
					Clipboard.SetDataObject(data, true);
			}
		}
	}
}
