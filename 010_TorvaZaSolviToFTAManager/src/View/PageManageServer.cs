/*
 * Shows the state of the licence server and offers buttons to query it, start it, stop it, reread
 * it and open its log, all through the action handler. Each action button puts an interim text in
 * the status label and calls the handler on the UI thread. When that call returns, UpdateStatus
 * queries the state again, replaces the label text and decides which of Start and Stop are
 * enabled. The buttons appear in a top-down flow under the label, in the order they are created.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// The licence server on this computer: its status, start, stop, reread, and its log.
    /// </summary>
    internal class PageManageServer : PageBase
    {
        private FlowLayoutPanel flowLayoutPanel1;
        private Label labelStatus;
        private Button buttonStart;
        private Button buttonStop;
        private Button buttonRefresh;
        private Button buttonStatus;
        private Button buttonLog;

        public PageManageServer(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleManageServer; }
        }

        public override PageID GetPageID
        {
            get { return PageID.ManageServer; }
        }

        public override void PageDidBecomeActive()
        {
            this.UpdateStatus();
        }

        /// <summary>
        /// Maps the handler's status to a label text; any value other than Running or Stopped shows
        /// as unknown.
        /// </summary>
        private void UpdateStatus()
        {
            ServerStatus status = actionHandler.OnServerGetStatus();
            switch (status)
            {
                case ServerStatus.Running:
                    this.labelStatus.Text = Strings.ServerStatusRunning;
                    break;
                case ServerStatus.Stopped:
                    this.labelStatus.Text = Strings.ServerStatusStopped;
                    break;
                default:
                    this.labelStatus.Text = Strings.ServerStatusUnknown;
                    break;
            }
            // Running disables only Start and Stopped disables only Stop. An unknown status leaves
            // both enabled.
            this.buttonStart.Enabled = status != ServerStatus.Running;
            this.buttonStop.Enabled = status != ServerStatus.Stopped;
        }

        private void buttonStart_Click(object sender, EventArgs e)
        {
            // This interim text is replaced by UpdateStatus once the handler returns.
            this.labelStatus.Text = Strings.ServerStatusStarting;
            actionHandler.OnServerStartRequested();
            this.UpdateStatus();
        }

        private void buttonStop_Click(object sender, EventArgs e)
        {
            this.labelStatus.Text = Strings.ServerStatusStopping;
            actionHandler.OnServerStopRequested();
            this.UpdateStatus();
        }

        private void buttonRefresh_Click(object sender, EventArgs e)
        {
            this.labelStatus.Text = Strings.ServerStatusRefreshing;
            actionHandler.OnServerRefreshRequested();
            this.UpdateStatus();
        }

        private void buttonStatus_Click(object sender, EventArgs e)
        {
            // Re-queries the status without asking the server to do anything.
            this.UpdateStatus();
        }

        private void buttonLog_Click(object sender, EventArgs e)
        {
            actionHandler.OnEditLogFile(this);
        }

        /// <summary>
        /// Creates an auto-sized button, wires its click handler and appends it to the flow panel.
        /// The order of the calls in InitializeComponent is therefore the order on screen: Status,
        /// Start, Stop, Reread, Log.
        /// </summary>
        private Button NewButton(string text, EventHandler click)
        {
            Button button = new Button();
            button.AutoSize = true;
            button.Text = text;
            button.Click += click;
            this.flowLayoutPanel1.Controls.Add(button);
            return button;
        }

        private void InitializeComponent()
        {
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.labelStatus = new Label();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.flowLayoutPanel1.Dock = DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            this.flowLayoutPanel1.WrapContents = false;
            this.flowLayoutPanel1.Padding = new Padding(12);
            this.flowLayoutPanel1.Controls.Add(this.labelStatus);
            this.labelStatus.AutoSize = true;
            this.labelStatus.Name = "labelStatus";
            this.buttonStatus = this.NewButton("Status", new EventHandler(this.buttonStatus_Click));
            this.buttonStart = this.NewButton("Start", new EventHandler(this.buttonStart_Click));
            this.buttonStop = this.NewButton("Stop", new EventHandler(this.buttonStop_Click));
            this.buttonRefresh = this.NewButton("Reread", new EventHandler(this.buttonRefresh_Click));
            this.buttonLog = this.NewButton("Log", new EventHandler(this.buttonLog_Click));
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "PageManageServer";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
