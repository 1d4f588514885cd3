using System;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Edits a Background (fill) in place in a property grid.
	/// </summary>
	public class BackgroundDlg : PropertyGridForm
	{
		public BackgroundDlg(Background background)
		{
			this.propertyGrid1.SelectedObject = background;
			this.Text = "Background";
		}
	}
}
