/*
 * Lets the user pick a borrow term in hours and then starts the borrow through the action handler.
 * Each time the page becomes active, it reloads the spinner's range and value from the handler.
 * Going forward stores the chosen hours first and only then requests the borrow, so the request
 * sees the new term.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Second borrow step: the borrow term in hours, at most the Presenter's cap for the chosen
    /// features; going on borrows them.
    /// </summary>
    internal class PageBorrowSetTerm : PageBaseStepper
    {
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelMax;
        private NumericUpDown numericHours;

        public PageBorrowSetTerm(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleBorrowSetTerm; }
        }

        public override PageID GetPageID
        {
            get { return PageID.BorrowSetTerm; }
        }

        public override void PageDidBecomeActive()
        {
            int max = actionHandler.OnGetMaxBorrowHours();
            this.numericHours.Minimum = 1;
            // The handler's cap is clamped to 1..8784 (24 * 366). A cap of 0 or below still gives
            // a valid range of 1..1, and a cap of 10000 becomes 8784.
            this.numericHours.Maximum = Math.Max(1, Math.Min(max, 24 * 366));
            // The stored term is clamped into the new range before it is assigned, because
            // NumericUpDown rejects a Value outside Minimum..Maximum. For example, a stored 0
            // shows as 1, and a stored 9000 with a cap of 48 shows as 48.
            this.numericHours.Value = Math.Min(this.numericHours.Maximum, Math.Max(1, actionHandler.OnGetBorrowHours()));
            // Shows the clamped maximum, not the raw value from the handler.
            this.labelMax.Text = string.Format(Strings.MaxBorrowTimeFormat, this.numericHours.Maximum);
        }

        public override bool NavigateToNextPageApproved()
        {
            if (this.numericHours.Value < 1)
            {
                MessageBox.Show(this, Strings.BorrowDurationAtLeastOneHour, Strings.CaptionBorrowDialog);
                return false;
            }
            // Stored before the borrow request so that the request uses this term.
            actionHandler.OnSetBorrowHours((int)this.numericHours.Value);
            actionHandler.OnFeatureBorrowRequested();
            return true;
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelMax = new Label();
            this.numericHours = new NumericUpDown();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.labelMax, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.numericHours, 0, 1);
            this.labelMax.AutoSize = true;
            this.numericHours.Width = 120;
            this.numericHours.Name = "numericHours";
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageBorrowSetTerm";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
