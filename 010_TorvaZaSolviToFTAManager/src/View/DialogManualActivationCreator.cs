/*
 * A modal form for entering a ManualActivationInfo, shown in a property grid. Each property edit
 * is sent to the action handler, and the handler's verdict comes back as a
 * "ManualActivationUpdate" notification that carries Info and Error. OK is enabled only when the
 * last reported error is empty and both typed checksums match the info. OK then commits through
 * the handler; a failed commit keeps the dialog open. The observer is added in the constructor and
 * removed in Dispose.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Entry of a manual (telephone) activation: the fields read out by support, checked by the
    /// Presenter as they change, and the two checksums, which must match the fields before the
    /// licence file can be written.
    /// </summary>
    internal class DialogManualActivationCreator : Form
    {
        private IUserActionHandler actionHandler;
        private ManualActivationInfo info;
        private string error = string.Empty;

        private TableLayoutPanel tableLayoutPanel1;
        private PropertyGrid propertyGridInfo;
        private Label labelChecksum1;
        private TextBox textBoxChecksum1;
        private Label labelChecksum2;
        private TextBox textBoxChecksum2;
        private Label labelError;
        private FlowLayoutPanel flowLayoutPanelButtons;
        private Button buttonOK;
        private Button buttonCancel;

        public DialogManualActivationCreator(IUserActionHandler actionHandler, ManualActivationInfo info)
        {
            this.actionHandler = actionHandler;
            this.info = info;
            this.InitializeComponent();
            this.propertyGridInfo.SelectedObject = info;
            // The observer is registered before the first update call, so an answer posted during
            // that call already reaches this form.
            NotificationCenter.AddObserver(new NotificationHandler(this.OnManualActivationUpdate), "ManualActivationUpdate");
            actionHandler.OnManualActivationInfoUpdated(info);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unregisters this form so notifications no longer reach it once it is disposed.
                NotificationCenter.RemoveObserver(this);
            }
            base.Dispose(disposing);
        }

        private void OnManualActivationUpdate(object sender, NotificationEventArgs e)
        {
            // This is a reference comparison, so updates about any other info object are ignored.
            if (e["Info"] != this.info)
            {
                return;
            }
            // A missing or non-string Error counts as no error.
            this.error = e["Error"] as string ?? string.Empty;
            this.UpdateStates();
        }

        private void UpdateStates()
        {
            // Input is trimmed and compared ignoring case, e.g. " ab12 " matches "AB12".
            bool checksumsOk = string.Equals(this.textBoxChecksum1.Text.Trim(), this.info.Checksum1, StringComparison.OrdinalIgnoreCase)
                && string.Equals(this.textBoxChecksum2.Text.Trim(), this.info.Checksum2, StringComparison.OrdinalIgnoreCase);
            this.labelError.Text = this.error;
            this.buttonOK.Enabled = string.IsNullOrEmpty(this.error) && checksumsOk;
        }

        private void propertyGridInfo_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            this.actionHandler.OnManualActivationInfoUpdated(this.info);
        }

        private void textBoxChecksum_TextChanged(object sender, EventArgs e)
        {
            this.UpdateStates();
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            string commitError = this.actionHandler.OnManualActivationCommit(this.info);
            // A null or empty result means the commit succeeded.
            if (!string.IsNullOrEmpty(commitError))
            {
                MessageBox.Show(this, commitError, Strings.ManualActivationErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // The dialog stays open so the fields can be corrected.
                return;
            }
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.propertyGridInfo = new PropertyGrid();
            this.labelChecksum1 = new Label();
            this.textBoxChecksum1 = new TextBox();
            this.labelChecksum2 = new Label();
            this.textBoxChecksum2 = new TextBox();
            this.labelError = new Label();
            this.flowLayoutPanelButtons = new FlowLayoutPanel();
            this.buttonOK = new Button();
            this.buttonCancel = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.RowCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.Controls.Add(this.propertyGridInfo, 0, 0);
            this.tableLayoutPanel1.SetColumnSpan(this.propertyGridInfo, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelChecksum1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.textBoxChecksum1, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.labelChecksum2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.textBoxChecksum2, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelError, 0, 3);
            this.tableLayoutPanel1.SetColumnSpan(this.labelError, 2);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanelButtons, 0, 4);
            this.tableLayoutPanel1.SetColumnSpan(this.flowLayoutPanelButtons, 2);
            this.propertyGridInfo.Dock = DockStyle.Fill;
            this.propertyGridInfo.Name = "propertyGridInfo";
            this.propertyGridInfo.PropertyValueChanged += new PropertyValueChangedEventHandler(this.propertyGridInfo_PropertyValueChanged);
            this.labelChecksum1.AutoSize = true;
            this.labelChecksum1.Text = "Checksum 1";
            this.textBoxChecksum1.Name = "textBoxChecksum1";
            this.textBoxChecksum1.Width = 80;
            this.textBoxChecksum1.TextChanged += new EventHandler(this.textBoxChecksum_TextChanged);
            this.labelChecksum2.AutoSize = true;
            this.labelChecksum2.Text = "Checksum 2";
            this.textBoxChecksum2.Name = "textBoxChecksum2";
            this.textBoxChecksum2.Width = 80;
            this.textBoxChecksum2.TextChanged += new EventHandler(this.textBoxChecksum_TextChanged);
            this.labelError.AutoSize = true;
            this.labelError.ForeColor = System.Drawing.Color.Red;
            this.labelError.Name = "labelError";
            this.flowLayoutPanelButtons.AutoSize = true;
            this.flowLayoutPanelButtons.Dock = DockStyle.Fill;
            this.flowLayoutPanelButtons.FlowDirection = FlowDirection.RightToLeft;
            this.flowLayoutPanelButtons.Controls.Add(this.buttonCancel);
            this.flowLayoutPanelButtons.Controls.Add(this.buttonOK);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Text = "OK";
            this.buttonOK.Enabled = false;
            this.buttonOK.Click += new EventHandler(this.buttonOK_Click);
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Text = "Cancel";
            this.AcceptButton = this.buttonOK;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(520, 560);
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = FormBorderStyle.Sizable;
            this.MinimizeBox = false;
            this.MaximizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Name = "DialogManualActivationCreator";
            this.Text = Strings.NavTitleGetNewActStepManualCreate;
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
