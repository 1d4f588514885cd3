using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The run-time property sheet: the chart's property pages as tabs, and a Close button. The
	/// pages write their changes to the chart as they are made.
	/// </summary>
	public class IxsaVexPropertySheet : System.Windows.Forms.Form
	{
		internal TabControl tabControl;
		private Button closeButton;
		internal ArrayList pages = new ArrayList();

		public IxsaVexPropertySheet()
		{
			this.tabControl = new TabControl();
			this.closeButton = new Button();
			this.SuspendLayout();
			this.tabControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.tabControl.Location = new Point(4, 4);
			this.tabControl.Size = new Size(472, 420);
			this.tabControl.Name = "tabControl";
			this.closeButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.closeButton.Location = new Point(400, 432);
			this.closeButton.Name = "closeButton";
			this.closeButton.Text = "Close";
			this.closeButton.DialogResult = DialogResult.OK;
			this.AcceptButton = this.closeButton;
			this.CancelButton = this.closeButton;
			this.ClientSize = new Size(480, 464);
			this.Controls.Add(this.tabControl);
			this.Controls.Add(this.closeButton);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "IxsaVexPropertySheet";
			this.Text = "Chart Properties";
			this.ResumeLayout(false);
		}

		public void AddPage(TabPage page)
		{
			pages.Add(page);
			tabControl.TabPages.Add(page);
		}

		public void SetStartPage(TabPage page)
		{
			tabControl.SelectedTab = page;
		}

		/// <summary>
		/// Has every page show the chart's current values again (after one page moved things).
		/// </summary>
		public void UpdatePages()
		{
			foreach (TabPage page in pages)
			{
				IPropertyPage p = page as IPropertyPage;
				if (p != null)
				{
					p.UpdatePage();
				}
			}
		}
	}
}
