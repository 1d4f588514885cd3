/*
 * Fills a read-only grid with the product, feature name and version of each borrow the handler
 * reports as successful, and rebuilds it from scratch each time the page becomes active.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Last borrow step: the features that were borrowed.
    /// </summary>
    internal class PageBorrowResults : PageBaseStepper
    {
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private CustomDataGrid gridResults;

        public PageBorrowResults(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleBorrowResults; }
        }

        public override PageID GetPageID
        {
            get { return PageID.BorrowResults; }
        }

        public override void PageDidBecomeActive()
        {
            // Clearing first keeps a revisit from duplicating rows, and a null list from the
            // handler leaves the grid empty.
            this.gridResults.Rows.Clear();
            List<FeatureInfo> borrows = actionHandler.OnGetSuccessfulBorrows();
            if (borrows == null)
            {
                return;
            }
            foreach (FeatureInfo feature in borrows)
            {
                // Values go in column order: product, then feature name under the "Activation"
                // header, then version.
                this.gridResults.Rows.Add(feature.ProductName, feature.FeatureName, feature.Version);
            }
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label1 = new Label();
            this.gridResults = new CustomDataGrid();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.gridResults, 0, 1);
            this.label1.AutoSize = true;
            this.label1.Text = Strings.NavTitleBorrowResults;
            this.gridResults.Dock = DockStyle.Fill;
            this.gridResults.ReadOnly = true;
            this.gridResults.Columns.Add("colProduct", Strings.GetActPrintProduct);
            this.gridResults.Columns.Add("colActivation", "Activation");
            this.gridResults.Columns.Add("colVersion", "Version");
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageBorrowResults";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
