/*
 * Lists borrowable features in a grid with a checkbox column, and each row carries its FeatureInfo
 * in Tag. The grid is exposed through GridBorrow so MainForm can wrap it in a list facade that
 * fills the rows. Moving to the next step collects the checked rows and hands them to the action
 * handler. Refresh asks the handler to reload the features.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// First borrow step: the served features (kept by the Presenter's borrow list through
    /// GridBorrow); the checked rows are handed to the Presenter when going on.
    /// </summary>
    internal class PageBorrowSelect : PageBaseStepper
    {
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private CustomDataGrid gridBorrow;
        private Button buttonRefresh;

        public PageBorrowSelect(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public DataGridView GridBorrow
        {
            get { return this.gridBorrow; }
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleBorrowSelect; }
        }

        public override PageID GetPageID
        {
            get { return PageID.BorrowSelect; }
        }

        public override bool NavigateToNextPageApproved()
        {
            // EndEdit commits a checkbox that is still being edited, so a box the user has just
            // clicked is counted.
            this.gridBorrow.EndEdit();
            List<FeatureInfo> selected = new List<FeatureInfo>();
            foreach (DataGridViewRow row in this.gridBorrow.Rows)
            {
                FeatureInfo feature = row.Tag as FeatureInfo;
                // Only rows with a FeatureInfo in Tag and a cell value of exactly true count, so
                // an unchecked or untouched cell (false or null) is skipped.
                if (feature != null && true.Equals(row.Cells["colSelect"].Value))
                {
                    selected.Add(feature);
                }
            }
            // With nothing checked the step is refused and the handler is not called.
            if (selected.Count < 1)
            {
                return false;
            }
            actionHandler.OnSetBorrows(this, selected);
            return true;
        }

        private void buttonRefresh_Click(object sender, EventArgs e)
        {
            actionHandler.OnFeatureRefreshRequested();
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label1 = new Label();
            this.gridBorrow = new CustomDataGrid();
            this.buttonRefresh = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.gridBorrow, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.buttonRefresh, 0, 2);
            this.label1.AutoSize = true;
            this.label1.Text = Strings.NavTitleBorrowSelect;
            this.gridBorrow.Dock = DockStyle.Fill;
            this.gridBorrow.Columns.Add(new DataGridViewCheckBoxColumn());
            this.gridBorrow.Columns[0].Name = "colSelect";
            this.gridBorrow.Columns.Add("colProduct", Strings.GetActPrintProduct);
            this.gridBorrow.Columns.Add("colActivation", Strings.RehostPrintSerialNumber);
            this.gridBorrow.Columns.Add("colVersion", "Version");
            this.gridBorrow.Columns.Add("colTotal", "Total");
            this.gridBorrow.Columns.Add("colInUse", "In use");
            this.gridBorrow.Columns.Add("colExpires", "Expires");
            this.gridBorrow.Columns["colActivation"].HeaderText = "Activation";
            this.buttonRefresh.AutoSize = true;
            this.buttonRefresh.Text = "Refresh";
            this.buttonRefresh.Click += new EventHandler(this.buttonRefresh_Click);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageBorrowSelect";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
