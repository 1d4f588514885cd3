/*
 * Shows two read-only grids in a split view: the upper one lists the selected search-path entries,
 * and the lower one holds activations that other code fills through DataGridActivations. The
 * constructor fills the path grid from the action handler's current search path and registers for
 * notifications. Refresh begin, update and end notifications show, advance and hide the progress
 * bar. Search-path notifications rebuild the path grid. Every handler that touches controls
 * re-posts itself to the UI thread with BeginInvoke, and Dispose removes the registrations.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	using TorvaZa.SolviTo.FTAManager.Presenter;
	using TorvaZa.SolviTo.FTACommon;

	public class PageFindActivations : PageBase
	{
		private System.ComponentModel.IContainer components;
		private SplitContainerEx splitContainer1;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelUpper;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelLower;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelLowerButtons;
		private System.Windows.Forms.Button buttonRefresh;
		private System.Windows.Forms.Label label2;
		private CustomDataGrid dataGridViewPaths;
		private CustomDataGrid dataGridViewActivations;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActProduct;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActActivation;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActVersion;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActSerialNumber;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActLocation;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActTotal;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActInUse;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActBorrowed;
		private System.Windows.Forms.DataGridViewTextBoxColumn colActExpires;
		private System.Windows.Forms.DataGridViewTextBoxColumn colBlank;
		private System.Windows.Forms.ProgressBar progressBar;
		private System.Windows.Forms.DataGridViewTextBoxColumn colPathLocationAlias;
		private System.Windows.Forms.DataGridViewTextBoxColumn colPathPath;
		private System.Windows.Forms.DataGridViewTextBoxColumn colPathServerStatus;
		private System.Windows.Forms.DataGridViewTextBoxColumn colPathConnectionStatus;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelTop;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.LinkLabel linkPathUpdate;

		public PageFindActivations(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler)
		{
			this.InitializeComponent();

			// Fills the path grid before any notification can arrive, so the page is populated
			// from the start.
			this.UpdatePath(actionHandler.SearchPath);

			NotificationCenter.AddObserver(this.OnFeatureListRefreshUpdate, "FeatureListRefreshUpdate");
			NotificationCenter.AddObserver(this.OnFeatureListRefreshBegin, "FeatureListRefreshBegin");
			NotificationCenter.AddObserver(this.OnFeatureListRefreshEnd, "FeatureListRefreshEnd");
			NotificationCenter.AddObserver(this.OnSearchPathDidChange, "SearchPathDidChange");
			// Both notifications go to the same handler. One that carries no PathList under
			// "SearchPath" leaves the grid unchanged.
			NotificationCenter.AddObserver(this.OnSearchPathDidChange, "SearchPathMightChange");
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Drops every registration made in the constructor, so no notification reaches a
				// disposed control.
				NotificationCenter.RemoveObserver(this);
			}

			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Write-only, so callers can enable or disable the refresh button but not read its state.
		/// </summary>
		public bool RefreshButtonEnable
		{
			set
			{
				this.buttonRefresh.Enabled = value;
			}
		}
		delegate void UpdatePathDelegate(PathList searchPath);
		/// <summary>
		/// Rebuilds the grid from scratch and adds a row only for selected elements, at a running
		/// index so they keep list order. For example, A (selected), B (not selected) and C
		/// (selected) give A in row 0 and C in row 1. Only the path column is set. Off the UI
		/// thread, the method queues itself and returns at once, so the grid changes later.
		/// </summary>
		void UpdatePath(PathList searchPath)
		{
			if(this.InvokeRequired)
			{
				this.BeginInvoke(new UpdatePathDelegate(this.UpdatePath), searchPath);
				return; 
			}

			this.dataGridViewPaths.SuspendLayout();
			this.dataGridViewPaths.Rows.Clear();
			int index = 0;
			foreach (PathElement path in searchPath)
			{
				if (path.Selected)
				{
					dataGridViewPaths.Rows.Insert(index, 1);
					DataGridViewRow row = this.dataGridViewPaths.Rows[index];
					row.Cells["colPathPath"].Value = path.Text;
					index++;
				}
			}
			this.dataGridViewPaths.ResumeLayout();
		}

		private void OnSearchPathDidChange(object sender, NotificationEventArgs e)
		{
			try
			{
				// A value that is not a PathList becomes null here, and the handler returns
				// without touching the grid.
				PathList searchPath = e["SearchPath"] as PathList;
				if (searchPath == null)
				{
					return;
				}

				this.UpdatePath(searchPath);
			}
			catch (Exception ex)
			{
				FTACore.Tracer.TraceCritical("PageFindAvailable.OnSearchPathDidChange exception: ", ex.Message);
			}
		}

		private void OnFeatureListRefreshUpdate(object sender, NotificationEventArgs e)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new MethodInvoker(delegate { this.OnFeatureListRefreshUpdate(sender, e); }));
				return;
			}

			try
			{
				// The cast throws if PercentDone is missing or not a boxed int, and the empty
				// catch drops that update. The range check keeps Value inside the bar's default 0
				// to 100 limits.
				int percent = (int)e["PercentDone"];
				if (percent >= 0 && percent <= 100)
				{
					this.progressBar.Value = percent;
				}
			}
			catch { }
		}

		private void OnFeatureListRefreshBegin(object sender, NotificationEventArgs e)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new MethodInvoker(delegate { this.OnFeatureListRefreshBegin(sender, e); }));
				return;
			}

			// Starts each run at 0 so the bar does not show the previous run's final value.
			this.progressBar.Value = 0;
			this.progressBar.Visible = true;
		}

		private void OnFeatureListRefreshEnd(object sender, NotificationEventArgs e)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new MethodInvoker(delegate { this.OnFeatureListRefreshEnd(sender, e); }));
				return;
			}

			this.progressBar.Visible = false;
		}

		public CustomDataGrid DataGridActivations
		{
			get
			{
				return this.dataGridViewActivations;
			}
		}

		public override string PageNavigationTitle
		{
			get { return Strings.NavTitleFindAvailableActivations; }
		}

		public override PageID GetPageID
		{
			get { return PageID.FindAvailableActivations; }
		}

		public override void PageDidBecomeActive()
		{
			// Rechecked each time the page becomes active, so the link follows the current
			// permission.
			this.linkPathUpdate.Visible = TorvaZa.SolviTo.FTACore.Security.Allows.ModifyingSearchPath;
		}

		private void linkPathUpdate_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// The dialog is modal and is disposed when closed. This method does not itself refresh
			// the path grid.
			using( DialogSearchPath dlg = new DialogSearchPath(this.actionHandler) )
			{
				dlg.ShowDialog(this);
			}
		}

		private void buttonRefresh_Click(object sender, EventArgs e)
		{
			this.actionHandler.OnFeatureRefreshRequested();
		}

		private void dataGridViewActivations_SelectionChanged(object sender, EventArgs e)
		{
			// Clearing the selection on every change keeps both grids display-only, with no row
			// left highlighted.
			this.dataGridViewActivations.ClearSelection();
		}

		private void dataGridViewPaths_SelectionChanged(object sender, EventArgs e)
		{
			this.dataGridViewPaths.ClearSelection();
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageFindActivations));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			this.splitContainer1 = new SplitContainerEx();
			this.tableLayoutPanelUpper = new System.Windows.Forms.TableLayoutPanel();
			this.dataGridViewPaths = new CustomDataGrid();
			this.colPathLocationAlias = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colPathPath = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colPathServerStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colPathConnectionStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.tableLayoutPanelTop = new System.Windows.Forms.TableLayoutPanel();
			this.label1 = new System.Windows.Forms.Label();
			this.linkPathUpdate = new System.Windows.Forms.LinkLabel();
			this.tableLayoutPanelLower = new System.Windows.Forms.TableLayoutPanel();
			this.flowLayoutPanelLowerButtons = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonRefresh = new System.Windows.Forms.Button();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.label2 = new System.Windows.Forms.Label();
			this.dataGridViewActivations = new CustomDataGrid();
			this.colActProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActActivation = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActSerialNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActTotal = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActInUse = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActBorrowed = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colActExpires = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colBlank = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.tableLayoutPanelUpper.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewPaths)).BeginInit();
			this.tableLayoutPanelTop.SuspendLayout();
			this.tableLayoutPanelLower.SuspendLayout();
			this.flowLayoutPanelLowerButtons.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewActivations)).BeginInit();
			this.SuspendLayout();
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.tableLayoutPanelUpper);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.tableLayoutPanelLower);
			// 
			// tableLayoutPanelUpper
			// 
			resources.ApplyResources(this.tableLayoutPanelUpper, "tableLayoutPanelUpper");
			this.tableLayoutPanelUpper.Controls.Add(this.dataGridViewPaths, 0, 1);
			this.tableLayoutPanelUpper.Controls.Add(this.tableLayoutPanelTop, 0, 0);
			this.tableLayoutPanelUpper.Name = "tableLayoutPanelUpper";
			// 
			// dataGridViewPaths
			// 
			this.dataGridViewPaths.CheckboxMultiSelectEnable = false;
			this.dataGridViewPaths.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
				this.colPathLocationAlias,
				this.colPathPath,
				this.colPathServerStatus,
				this.colPathConnectionStatus});
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9.75F);
			dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewPaths.DefaultCellStyle = dataGridViewCellStyle1;
			resources.ApplyResources(this.dataGridViewPaths, "dataGridViewPaths");
			this.dataGridViewPaths.MultiSelect = false;
			this.dataGridViewPaths.Name = "dataGridViewPaths";
			this.dataGridViewPaths.ReadOnly = true;
			this.dataGridViewPaths.SelectionChanged += new System.EventHandler(this.dataGridViewPaths_SelectionChanged);
			// 
			// colPathLocationAlias
			// 
			this.colPathLocationAlias.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.colPathLocationAlias.FillWeight = 50F;
			resources.ApplyResources(this.colPathLocationAlias, "colPathLocationAlias");
			this.colPathLocationAlias.MaxInputLength = 100;
			this.colPathLocationAlias.Name = "colPathLocationAlias";
			this.colPathLocationAlias.ReadOnly = true;
			this.colPathLocationAlias.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// colPathPath
			// 
			this.colPathPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			resources.ApplyResources(this.colPathPath, "colPathPath");
			this.colPathPath.MaxInputLength = 255;
			this.colPathPath.Name = "colPathPath";
			this.colPathPath.ReadOnly = true;
			this.colPathPath.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.colPathPath.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// colPathServerStatus
			// 
			resources.ApplyResources(this.colPathServerStatus, "colPathServerStatus");
			this.colPathServerStatus.Name = "colPathServerStatus";
			this.colPathServerStatus.ReadOnly = true;
			this.colPathServerStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// colPathConnectionStatus
			// 
			resources.ApplyResources(this.colPathConnectionStatus, "colPathConnectionStatus");
			this.colPathConnectionStatus.Name = "colPathConnectionStatus";
			this.colPathConnectionStatus.ReadOnly = true;
			this.colPathConnectionStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// tableLayoutPanelTop
			// 
			resources.ApplyResources(this.tableLayoutPanelTop, "tableLayoutPanelTop");
			this.tableLayoutPanelTop.Controls.Add(this.label1, 0, 0);
			this.tableLayoutPanelTop.Controls.Add(this.linkPathUpdate, 1, 0);
			this.tableLayoutPanelTop.Name = "tableLayoutPanelTop";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// linkPathUpdate
			// 
			resources.ApplyResources(this.linkPathUpdate, "linkPathUpdate");
			this.linkPathUpdate.Name = "linkPathUpdate";
			this.linkPathUpdate.TabStop = true;
			this.linkPathUpdate.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkPathUpdate_LinkClicked);
			// 
			// tableLayoutPanelLower
			// 
			resources.ApplyResources(this.tableLayoutPanelLower, "tableLayoutPanelLower");
			this.tableLayoutPanelLower.Controls.Add(this.flowLayoutPanelLowerButtons, 0, 2);
			this.tableLayoutPanelLower.Controls.Add(this.label2, 0, 0);
			this.tableLayoutPanelLower.Controls.Add(this.dataGridViewActivations, 0, 1);
			this.tableLayoutPanelLower.Name = "tableLayoutPanelLower";
			// 
			// flowLayoutPanelLowerButtons
			// 
			resources.ApplyResources(this.flowLayoutPanelLowerButtons, "flowLayoutPanelLowerButtons");
			this.flowLayoutPanelLowerButtons.Controls.Add(this.buttonRefresh);
			this.flowLayoutPanelLowerButtons.Controls.Add(this.progressBar);
			this.flowLayoutPanelLowerButtons.Name = "flowLayoutPanelLowerButtons";
			// 
			// buttonRefresh
			// 
			resources.ApplyResources(this.buttonRefresh, "buttonRefresh");
			this.buttonRefresh.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonRefresh.Name = "buttonRefresh";
			this.buttonRefresh.UseVisualStyleBackColor = false;
			this.buttonRefresh.Click += new System.EventHandler(this.buttonRefresh_Click);
			// 
			// progressBar
			// 
			resources.ApplyResources(this.progressBar, "progressBar");
			this.progressBar.Name = "progressBar";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// dataGridViewActivations
			// 
			this.dataGridViewActivations.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
				this.colActProduct,
				this.colActActivation,
				this.colActVersion,
				this.colActSerialNumber,
				this.colActLocation,
				this.colActTotal,
				this.colActInUse,
				this.colActBorrowed,
				this.colActExpires,
				this.colBlank});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Arial", 9.75F);
			dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewActivations.DefaultCellStyle = dataGridViewCellStyle2;
			resources.ApplyResources(this.dataGridViewActivations, "dataGridViewActivations");
			this.dataGridViewActivations.MultiSelect = false;
			this.dataGridViewActivations.Name = "dataGridViewActivations";
			this.dataGridViewActivations.ReadOnly = true;
			this.dataGridViewActivations.StandardTab = true;
			this.dataGridViewActivations.SelectionChanged += new System.EventHandler(this.dataGridViewActivations_SelectionChanged);
			// 
			// colActProduct
			// 
			this.colActProduct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActProduct.FillWeight = 10F;
			resources.ApplyResources(this.colActProduct, "colActProduct");
			this.colActProduct.Name = "colActProduct";
			this.colActProduct.ReadOnly = true;
			// 
			// colActActivation
			// 
			this.colActActivation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActActivation.FillWeight = 7F;
			resources.ApplyResources(this.colActActivation, "colActActivation");
			this.colActActivation.Name = "colActActivation";
			this.colActActivation.ReadOnly = true;
			// 
			// colActVersion
			// 
			this.colActVersion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActVersion.FillWeight = 5F;
			resources.ApplyResources(this.colActVersion, "colActVersion");
			this.colActVersion.Name = "colActVersion";
			this.colActVersion.ReadOnly = true;
			// 
			// colActSerialNumber
			// 
			this.colActSerialNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActSerialNumber.FillWeight = 7F;
			resources.ApplyResources(this.colActSerialNumber, "colActSerialNumber");
			this.colActSerialNumber.Name = "colActSerialNumber";
			this.colActSerialNumber.ReadOnly = true;
			// 
			// colActLocation
			// 
			this.colActLocation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActLocation.FillWeight = 11F;
			resources.ApplyResources(this.colActLocation, "colActLocation");
			this.colActLocation.Name = "colActLocation";
			this.colActLocation.ReadOnly = true;
			// 
			// colActTotal
			// 
			this.colActTotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActTotal.FillWeight = 5F;
			resources.ApplyResources(this.colActTotal, "colActTotal");
			this.colActTotal.Name = "colActTotal";
			this.colActTotal.ReadOnly = true;
			// 
			// colActInUse
			// 
			this.colActInUse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActInUse.FillWeight = 5F;
			resources.ApplyResources(this.colActInUse, "colActInUse");
			this.colActInUse.Name = "colActInUse";
			this.colActInUse.ReadOnly = true;
			// 
			// colActBorrowed
			// 
			this.colActBorrowed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActBorrowed.FillWeight = 5F;
			resources.ApplyResources(this.colActBorrowed, "colActBorrowed");
			this.colActBorrowed.Name = "colActBorrowed";
			this.colActBorrowed.ReadOnly = true;
			// 
			// colActExpires
			// 
			this.colActExpires.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
			this.colActExpires.FillWeight = 5F;
			resources.ApplyResources(this.colActExpires, "colActExpires");
			this.colActExpires.Name = "colActExpires";
			this.colActExpires.ReadOnly = true;
			// 
			// colBlank
			// 
			this.colBlank.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			resources.ApplyResources(this.colBlank, "colBlank");
			this.colBlank.Name = "colBlank";
			this.colBlank.ReadOnly = true;
			// 
			// PageFindActivations
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.splitContainer1);
			this.Name = "PageFindActivations";
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			this.tableLayoutPanelUpper.ResumeLayout(false);
			this.tableLayoutPanelUpper.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewPaths)).EndInit();
			this.tableLayoutPanelTop.ResumeLayout(false);
			this.tableLayoutPanelLower.ResumeLayout(false);
			this.flowLayoutPanelLowerButtons.ResumeLayout(false);
			this.flowLayoutPanelLowerButtons.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewActivations)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
