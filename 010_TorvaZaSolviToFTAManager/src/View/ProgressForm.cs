/*
 * A modal dialog driven by a background task. A caller on another thread waits in WaitForLoad
 * until the form is shown, then posts status, percentage and result lines, and calls Finish at the
 * end. Each of these calls goes through BeginInvoke, so the controls change only on the UI thread
 * and the task does not wait for them. Cancelling only sets a flag that the task reads through
 * UserCanceled. The form refuses to close until Finish's posted delegate has run.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Drawing;
    using System.Threading;
    using System.Windows.Forms;

    /// <summary>
    /// Progress of a long operation, shown modal on the UI thread while the Presenter's
    /// background task reports into it. Results stay on show after the task ends, until the user
    /// closes the form; with no results it closes by itself.
    /// </summary>
    internal class ProgressForm : Form
    {
        /// <summary>
        /// Set in OnShown. Wait on it before the first report, because BeginInvoke needs the window
        /// handle to exist.
        /// </summary>
        private readonly ManualResetEvent loaded = new ManualResetEvent(false);
        /// <summary>
        /// Marked volatile because it is written on the UI thread and read from the background
        /// task.
        /// </summary>
        private volatile bool userCanceled;
        /// <summary>
        /// Set only on the UI thread, inside the delegate that Finish posts.
        /// </summary>
        private bool finished;

        private TableLayoutPanel tableLayoutPanel1;
        private Label labelStatus;
        private ProgressBar progressBar;
        private ListBox listBoxResults;
        private Button buttonCancel;

        public ProgressForm(string title, string status, bool indeterminate)
        {
            this.InitializeComponent();
            this.Text = title;
            this.labelStatus.Text = status;
            this.progressBar.Style = indeterminate ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous;
        }

        public bool UserCanceled
        {
            get { return userCanceled; }
        }

        /// <summary>
        /// The task has finished; the results are on show.
        /// </summary>
        public bool Finished
        {
            get { return finished; }
        }

        public ListBox.ObjectCollection Results
        {
            get { return this.listBoxResults.Items; }
        }

        public void WaitForLoad()
        {
            this.loaded.WaitOne();
        }

        public void ReportProgress(string text, int progress)
        {
            this.BeginInvoke((MethodInvoker)delegate
            {
                this.labelStatus.Text = text;
                // Clamped to 0..100, the bar's default range, because a Value outside
                // Minimum..Maximum throws. For example, 130 shows as 100 and -5 as 0.
                this.progressBar.Value = Math.Max(0, Math.Min(100, progress));
            });
        }

        public void AddResult(string text)
        {
            this.BeginInvoke((MethodInvoker)delegate { this.listBoxResults.Items.Add(text); });
        }

        /// <summary>
        /// Called by the background task when it is done.
        /// </summary>
        public void Finish()
        {
            this.BeginInvoke((MethodInvoker)delegate
            {
                this.finished = true;
                // With no result lines there is nothing to show, so the form closes at once.
                // finished is set first, so OnFormClosing lets this close through.
                if (this.listBoxResults.Items.Count == 0)
                {
                    this.Close();
                    return;
                }
                this.progressBar.Style = ProgressBarStyle.Continuous;
                this.progressBar.Value = 100;
                // Any result line makes the status read "completed with errors".
                this.labelStatus.Text = Strings.OperationCompletedWithErrors;
                this.buttonCancel.Text = Strings.Close;
                this.buttonCancel.Enabled = true;
            });
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            this.loaded.Set();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Until the task has finished, closing only asks it to cancel.
            if (!this.finished)
            {
                // Before Finish, closing from the title bar is turned into a cancel request; after
                // Finish, closing goes through.
                e.Cancel = true;
                this.buttonCancel_Click(this, EventArgs.Empty);
            }
            base.OnFormClosing(e);
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // After Finish, the same button reads Close and closes the form.
            if (this.finished)
            {
                this.Close();
                return;
            }
            this.userCanceled = true;
            this.buttonCancel.Text = Strings.Canceling;
            // Disabled so that cancel is requested only once; Finish enables it again.
            this.buttonCancel.Enabled = false;
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelStatus = new Label();
            this.progressBar = new ProgressBar();
            this.listBoxResults = new ListBox();
            this.buttonCancel = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 4;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.Controls.Add(this.labelStatus, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.progressBar, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.listBoxResults, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.buttonCancel, 0, 3);
            this.labelStatus.AutoSize = true;
            this.labelStatus.Name = "labelStatus";
            this.progressBar.Dock = DockStyle.Fill;
            this.progressBar.Name = "progressBar";
            this.listBoxResults.Dock = DockStyle.Fill;
            this.listBoxResults.HorizontalScrollbar = true;
            this.listBoxResults.Name = "listBoxResults";
            this.buttonCancel.Anchor = AnchorStyles.Right;
            this.buttonCancel.AutoSize = true;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new EventHandler(this.buttonCancel_Click);
            this.ClientSize = new Size(520, 260);
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MinimizeBox = false;
            this.MaximizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Name = "ProgressForm";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
