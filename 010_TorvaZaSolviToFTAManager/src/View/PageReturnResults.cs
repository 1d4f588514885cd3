/*
 * Shows, after a return, a read-only grid of the returns that succeeded, with product, feature and
 * borrow start time. Each activation calls ClearHistory, empties the grid and refills it from the
 * action handler's list.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using TorvaZa.SolviTo.FTAManager.Presenter;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class PageReturnResults : PageBaseStepper
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private CustomDataGrid gridResults;
        private DataGridViewTextBoxColumn colProduct;
        private DataGridViewTextBoxColumn colActivation;
        private DataGridViewTextBoxColumn colBorrowDate;
        private DataGridViewTextBoxColumn colBlank;

        public PageReturnResults(PageBase parentPage, IUserActionHandler actionHandler) : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(PageReturnResults));
            DataGridViewCellStyle style = new DataGridViewCellStyle();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.gridResults = new CustomDataGrid();
            this.colProduct = new DataGridViewTextBoxColumn();
            this.colActivation = new DataGridViewTextBoxColumn();
            this.colBorrowDate = new DataGridViewTextBoxColumn();
            this.colBlank = new DataGridViewTextBoxColumn();
            this.label1 = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize) this.gridResults).BeginInit();
            base.SuspendLayout();
            manager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.gridResults, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.gridResults.Columns.AddRange(new DataGridViewColumn[] { this.colProduct, this.colActivation, this.colBorrowDate, this.colBlank });
            style.Alignment = DataGridViewContentAlignment.MiddleLeft;
            style.BackColor = SystemColors.Window;
            style.Font = new System.Drawing.Font("Arial", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            style.ForeColor = System.Drawing.Color.Black;
            style.SelectionBackColor = SystemColors.Highlight;
            style.SelectionForeColor = SystemColors.HighlightText;
            style.WrapMode = DataGridViewTriState.False;
            this.gridResults.DefaultCellStyle = style;
            manager.ApplyResources(this.gridResults, "gridResults");
            this.gridResults.Name = "gridResults";
            this.colProduct.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colProduct, "colProduct");
            this.colProduct.Name = "colProduct";
            this.colProduct.ReadOnly = true;
            this.colActivation.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colActivation, "colActivation");
            this.colActivation.Name = "colActivation";
            this.colActivation.ReadOnly = true;
            this.colBorrowDate.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colBorrowDate, "colBorrowDate");
            this.colBorrowDate.Name = "colBorrowDate";
            this.colBorrowDate.ReadOnly = true;
            this.colBlank.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            manager.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            manager.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            manager.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            base.Controls.Add(this.tableLayoutPanel1);
            base.Name = "PageReturnResults";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize) this.gridResults).EndInit();
            base.ResumeLayout(false);
        }

        public override string PageNavigationTitle =>
            Strings.NavTitleReturnResults;

        public override PageID GetPageID =>
            PageID.ReturnResults;

        public override void PageDidBecomeActive()
        {
            this.ClearHistory();
            this.gridResults.Rows.Clear();
            var finfoList = this.actionHandler.OnGetSuccessfulReturns();
            // A null list leaves the grid empty.
            if (finfoList == null)
            {
                return;
            }
            foreach (var info in finfoList)
            {
                int index = this.gridResults.Rows.Add();
                DataGridViewRow row = this.gridResults.Rows[index];
                row.Cells["colProduct"].Value = info.ProductName;
                row.Cells["colActivation"].Value = info.FeatureName;
                // The borrow start is converted to local time and shown as short date plus short
                // time; a missing value leaves the cell empty.
                if (info.BorrowStartTime.HasValue)
                {
                    DateTime bst = info.BorrowStartTime.Value;
                    bst = bst.ToLocalTime();
                    row.Cells["colBorrowDate"].Value = string.Format("{0} {1}", bst.ToShortDateString(), bst.ToShortTimeString());
                }
            }
        }
    }
}
