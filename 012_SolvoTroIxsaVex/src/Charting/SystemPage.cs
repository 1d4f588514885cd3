/*
 * Builds a tab page with a smoothing drop-down and a text auto-size check box, and links them to a
 * Chart. InitPage must run before the user edits, because the handlers use chart, which is null
 * until then. UpdatePage copies the chart's settings into the controls while initializingPage is
 * set. That flag makes the change events raised during the copy write nothing back. User edits set
 * the chart property and then call RecalcLayout.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The System property page: chart-wide drawing settings (smoothing, automatic text size).
	/// </summary>
	public class SystemPage : TabPage, IPropertyPage
	{
		private Label smoothingLabel;
		private ComboBox smoothingComboBox;
		private CheckBox autoSizeCheckBox;
		internal Chart chart = null;
		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// This flag is true only inside UpdatePage, so the handlers can tell control updates made
		/// by code from user edits.
		/// </summary>
		internal bool initializingPage = false;

		public SystemPage()
		{
			this.smoothingLabel = new Label();
			this.smoothingComboBox = new ComboBox();
			this.autoSizeCheckBox = new CheckBox();
			this.smoothingLabel.Location = new Point(16, 20);
			this.smoothingLabel.Size = new Size(100, 20);
			this.smoothingLabel.Text = "Smoothing:";
			this.smoothingComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			this.smoothingComboBox.Location = new Point(120, 18);
			this.smoothingComboBox.Size = new Size(160, 21);
			this.smoothingComboBox.Name = "smoothingComboBox";
			// The items are the SmoothingMode values themselves. Selecting one from the chart's
			// current value works by enum equality, and the handler can cast the selected item
			// straight back.
			this.smoothingComboBox.Items.AddRange(new object[] { SmoothingMode.None, SmoothingMode.HighSpeed, SmoothingMode.HighQuality, SmoothingMode.AntiAlias });
			this.smoothingComboBox.SelectedIndexChanged += new EventHandler(this.smoothingComboBox_SelectedIndexChanged);
			this.autoSizeCheckBox.Location = new Point(120, 50);
			this.autoSizeCheckBox.Size = new Size(240, 20);
			this.autoSizeCheckBox.Text = "Auto size all text";
			this.autoSizeCheckBox.Name = "autoSizeCheckBox";
			this.autoSizeCheckBox.CheckedChanged += new EventHandler(this.autoSizeCheckBox_CheckedChanged);
			this.Controls.AddRange(new Control[] { this.smoothingLabel, this.smoothingComboBox, this.autoSizeCheckBox });
			this.Text = "System";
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
			// Setting SelectedItem raises SelectedIndexChanged, and setting Checked can raise
			// CheckedChanged. The flag set above keeps those events from writing back to the
			// chart.
			smoothingComboBox.SelectedItem = chart.SmoothingMode;
			autoSizeCheckBox.Checked = chart.AutoSizeText;
			initializingPage = false;
		}

		private void smoothingComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The null check covers the event fired when the selection is cleared, for example
			// when the chart's mode is not one of the four listed.
			if (!initializingPage && smoothingComboBox.SelectedItem != null)
			{
				chart.SmoothingMode = (SmoothingMode)smoothingComboBox.SelectedItem;
				// The layout is recalculated right after each change so the chart reflects the new
				// setting.
				chart.RecalcLayout();
			}
		}

		private void autoSizeCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.AutoSizeText = autoSizeCheckBox.Checked;
				chart.RecalcLayout();
			}
		}
	}
}
