/*
 * Builds a tab page that edits the chart title's text, visibility and text auto-sizing through a
 * text box and two check boxes. InitPage stores the Chart and fills the controls through
 * UpdatePage. Until then chart is null, and any handler that runs would fail. While UpdatePage
 * copies values in, initializingPage suppresses the change handlers. Afterwards, each user edit is
 * written straight to the matching ChartTitle property, with no layout call from this page.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The Title property page: the title's text, visibility and text auto-sizing.
	/// </summary>
	public class TitlePage : TabPage, IPropertyPage
	{
		private Label textLabel;
		private TextBox titleTextBox;
		private CheckBox visibleCheckBox;
		private CheckBox autoSizeCheckBox;
		internal Chart chart = null;
		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// This flag is true only inside UpdatePage, so the handlers ignore the change events
		/// caused by filling the controls.
		/// </summary>
		internal bool initializingPage = false;

		public TitlePage()
		{
			this.textLabel = new Label();
			this.titleTextBox = new TextBox();
			this.visibleCheckBox = new CheckBox();
			this.autoSizeCheckBox = new CheckBox();
			this.textLabel.Location = new Point(16, 20);
			this.textLabel.Size = new Size(80, 20);
			this.textLabel.Text = "Title text:";
			this.titleTextBox.Location = new Point(100, 18);
			this.titleTextBox.Size = new Size(300, 20);
			this.titleTextBox.Name = "titleTextBox";
			this.titleTextBox.TextChanged += new EventHandler(this.titleTextBox_TextChanged);
			this.visibleCheckBox.Location = new Point(100, 50);
			this.visibleCheckBox.Size = new Size(200, 20);
			this.visibleCheckBox.Text = "Show title";
			this.visibleCheckBox.Name = "visibleCheckBox";
			this.visibleCheckBox.CheckedChanged += new EventHandler(this.visibleCheckBox_CheckedChanged);
			this.autoSizeCheckBox.Location = new Point(100, 76);
			this.autoSizeCheckBox.Size = new Size(200, 20);
			this.autoSizeCheckBox.Text = "Auto size text";
			this.autoSizeCheckBox.Name = "autoSizeCheckBox";
			this.autoSizeCheckBox.CheckedChanged += new EventHandler(this.autoSizeCheckBox_CheckedChanged);
			this.Controls.AddRange(new Control[] { this.textLabel, this.titleTextBox, this.visibleCheckBox, this.autoSizeCheckBox });
			this.Text = "Title";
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
			// Assigning Text and Checked raises TextChanged and CheckedChanged. Those events are
			// ignored because the flag is set.
			titleTextBox.Text = chart.ChartTitle.Text;
			visibleCheckBox.Checked = chart.ChartTitle.IsVisible;
			autoSizeCheckBox.Checked = chart.ChartTitle.AutoSizeText;
			initializingPage = false;
		}

		/// <summary>
		/// TextChanged fires on every keystroke, so the title text is updated with each character
		/// typed, not only when editing ends.
		/// </summary>
		private void titleTextBox_TextChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.ChartTitle.Text = titleTextBox.Text;
		}

		/// <summary>
		/// Clearing this check box sets IsVisible to false on the title. The title's text and
		/// auto-size setting are left as they are.
		/// </summary>
		private void visibleCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.ChartTitle.IsVisible = visibleCheckBox.Checked;
		}

		/// <summary>
		/// Only the title's own AutoSizeText is set here. The chart-wide setting on the System page
		/// is a separate property of Chart.
		/// </summary>
		private void autoSizeCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.ChartTitle.AutoSizeText = autoSizeCheckBox.Checked;
		}
	}
}
