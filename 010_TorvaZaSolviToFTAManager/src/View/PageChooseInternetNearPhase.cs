/*
 * Chooses between the two phases of activating through a nearby computer, and on each choice
 * replaces the steps that follow in the enclosing step control. The start phase queues three pages
 * and the complete phase two. Every switch builds new page instances whose parent is the stepper.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Activation through a computer near by: either start (write this computer's host IDs to a
    /// transport file) or complete (copy the licence files brought back into the activation folder).
    /// </summary>
    public class PageChooseInternetNearPhase : PageBaseStepper
    {
        private StepControl stepper;
        private TableLayoutPanel tableLayoutPanel1;
        private RadioButton radioButtonStart;
        private RadioButton radioButtonComplete;

        public PageChooseInternetNearPhase(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
            // Checked before stepper is set: the steps that follow are already the start phase's.
            this.radioButtonStart.Checked = true;
            // If the parent page is not a StepControl, stepper stays null and both handlers return
            // early, so the choice then changes no steps.
            this.stepper = parentPage as StepControl;
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleChooseInternetNearPhase; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationChooseInternetNearPhase; }
        }

        private void radioButtonStart_CheckedChanged(object sender, EventArgs e)
        {
            // CheckedChanged fires on both buttons when the choice moves, including the one being
            // unchecked. Returning unless this button is now checked makes each switch set the
            // future steps only once.
            if (!this.radioButtonStart.Checked || this.stepper == null)
            {
                return;
            }
            // Replaces whatever steps were queued, so choosing again discards the other phase's
            // pages.
            this.stepper.SetFutureSteps(new PageBaseStepper[] {
                new PageGetHostIDFile(this.stepper, actionHandler),
                new PageGetHostIDs(this.stepper, actionHandler),
                new PageCreateHostIDFile(this.stepper, actionHandler)
            });
        }

        private void radioButtonComplete_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.radioButtonComplete.Checked || this.stepper == null)
            {
                return;
            }
            // Like the start branch, but it queues two pages instead of three.
            this.stepper.SetFutureSteps(new PageBaseStepper[] {
                new PageGetDownloadedFilesLocation(this.stepper, actionHandler),
                new PageCopyFilesConfirmation(this.stepper, actionHandler)
            });
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.radioButtonStart = new RadioButton();
            this.radioButtonComplete = new RadioButton();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.radioButtonStart, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonComplete, 0, 1);
            this.radioButtonStart.AutoSize = true;
            this.radioButtonStart.Name = "radioButtonStart";
            this.radioButtonStart.Text = Strings.InternetNearPhaseStart;
            this.radioButtonStart.CheckedChanged += new EventHandler(this.radioButtonStart_CheckedChanged);
            this.radioButtonComplete.AutoSize = true;
            this.radioButtonComplete.Name = "radioButtonComplete";
            this.radioButtonComplete.Text = Strings.InternetNearPhaseComplete;
            this.radioButtonComplete.CheckedChanged += new EventHandler(this.radioButtonComplete_CheckedChanged);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageChooseInternetNearPhase";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
