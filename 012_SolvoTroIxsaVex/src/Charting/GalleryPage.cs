/*
 * Lists every ChartType except Unset, in enum order, and selects the chart's current type. When
 * the user picks another type, it is set on the chart and the owning sheet refreshes all its
 * pages, this one included. InitPage must run first, since it supplies the chart and the sheet.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The Gallery property page: picks the chart type from the list of all chart types.
	/// </summary>
	public class GalleryPage : TabPage, IPropertyPage
	{
		private ListBox chartTypeListBox;
		internal Chart chart = null;
		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// Set while UpdatePage selects the chart's type, so the selection change that this causes
		/// is not written back to the chart and does not refresh the sheet again.
		/// </summary>
		internal bool initializingPage = false;

		public GalleryPage()
		{
			this.chartTypeListBox = new ListBox();
			this.chartTypeListBox.Location = new Point(16, 16);
			this.chartTypeListBox.Size = new Size(300, 340);
			this.chartTypeListBox.Name = "chartTypeListBox";
			foreach (ChartType t in Enum.GetValues(typeof(ChartType)))
			{
				if (ChartType.Unset != t)
					this.chartTypeListBox.Items.Add(t);
			}
			this.chartTypeListBox.SelectedIndexChanged += new EventHandler(this.chartTypeListBox_SelectedIndexChanged);
			this.Controls.Add(this.chartTypeListBox);
			this.Text = "Gallery";
		}

		internal void InitPage(Chart c, IxsaVexPropertySheet sheet)
		{
			chart = c;
			propSheet = sheet;
			UpdatePage();
		}

		public void UpdatePage()
		{
			initializingPage = true;
			chartTypeListBox.SelectedItem = chart.ChartType;
			initializingPage = false;
		}

		private void chartTypeListBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage && chartTypeListBox.SelectedItem != null)
			{
				chart.ChartType = (ChartType)chartTypeListBox.SelectedItem;
				propSheet.UpdatePages();
			}
		}
	}
}
