/*
 * Lists borrowed features in a grid with a check box per row, and on going forward hands the
 * checked ones to the action handler for return. Each row keeps its FeatureInfo in its Tag, so the
 * selection is read back as those objects and not from the shown texts. The list is filled from
 * outside through SetBorrowedFeatures; the page does not fetch it itself.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// First return step: the borrowed features (set by the main window from the Presenter's
    /// borrowed list); going on returns the checked ones.
    /// </summary>
    internal class PageReturnSelect : PageBaseStepper
    {
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private CustomDataGrid gridBorrowed;

        public PageReturnSelect(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleReturnSelect; }
        }

        public override PageID GetPageID
        {
            get { return PageID.ReturnSelect; }
        }

        public void SetBorrowedFeatures(List<FeatureInfo> features)
        {
            // Clearing first makes each call replace the list rather than append to it. The
            // features list must not be null, or the foreach throws.
            this.gridBorrowed.Rows.Clear();
            foreach (FeatureInfo feature in features)
            {
                // Values fill the columns in order: an unchecked box, then product, feature name
                // and server.
                int index = this.gridBorrowed.Rows.Add(false, feature.ProductName, feature.FeatureName, feature.Server);
                this.gridBorrowed.Rows[index].Tag = feature;
            }
        }

        public override bool NavigateToNextPageApproved()
        {
            // Commits a check box that is still being edited; without this, the last click may not
            // yet be in the cell's Value.
            this.gridBorrowed.EndEdit();
            List<FeatureInfo> selected = new List<FeatureInfo>();
            foreach (DataGridViewRow row in this.gridBorrowed.Rows)
            {
                FeatureInfo feature = row.Tag as FeatureInfo;
                // true.Equals treats a cell Value that is null or not a bool as unchecked.
                if (feature != null && true.Equals(row.Cells["colSelect"].Value))
                {
                    selected.Add(feature);
                }
            }
            // With nothing checked, the page stays where it is and no request is made; no message
            // is shown.
            if (selected.Count < 1)
            {
                return false;
            }
            actionHandler.OnFeatureReturnRequested(selected);
            return true;
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label1 = new Label();
            this.gridBorrowed = new CustomDataGrid();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.gridBorrowed, 0, 1);
            this.label1.AutoSize = true;
            this.label1.Text = Strings.NavTitleReturnSelect;
            this.gridBorrowed.Dock = DockStyle.Fill;
            this.gridBorrowed.Columns.Add(new DataGridViewCheckBoxColumn());
            this.gridBorrowed.Columns[0].Name = "colSelect";
            this.gridBorrowed.Columns.Add("colProduct", Strings.GetActPrintProduct);
            this.gridBorrowed.Columns.Add("colActivation", "Activation");
            this.gridBorrowed.Columns.Add("colBorrowed", "Borrowed");
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageReturnSelect";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
