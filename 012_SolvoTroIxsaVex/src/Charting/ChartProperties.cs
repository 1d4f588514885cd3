using System;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart property window: the chart control's properties in a property grid.
	/// </summary>
	public class ChartProperties : PropertyGridForm
	{
		public ChartProperties(System.Windows.Forms.UserControl owner)
		{
			this.propertyGrid1.SelectedObject = owner;
			this.Text = "Chart Properties";
		}
	}
}
