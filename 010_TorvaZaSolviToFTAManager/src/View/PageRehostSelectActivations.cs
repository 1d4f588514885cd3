/*
 * Runs the rehost step where the user ticks which activations to move, then performs the rehost
 * when the wizard advances. PageDidBecomeActive fills the grid from the action handler's
 * activation files, and each row's Tag holds its RehostInfo. Check-box edits are committed right
 * away, so every toggle posts "NextStepEnableUpdated" and the stepper re-reads IsNextStepEnabled.
 * The import button can merge entries from a transport XML file into the grid while keeping
 * current ticks. NavigateToNextPageApproved collects the ticked rows, passes them to OnRehost, and
 * for the this-computer path replaces the final page according to the result.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class PageRehostSelectActivations : PageBaseStepper
    {
        /// <summary>
        /// Set from the parent page in the constructor so later steps can be replaced with
        /// SetFutureSteps.
        /// </summary>
        private StepControl stepper;
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelPrompt;
        private CustomDataGrid gridSelect;
        private FlowLayoutPanel flowLayoutPanelImport;
        private Button buttonImport;
        private DataGridViewCheckBoxColumn colSelect;
        private DataGridViewTextBoxColumn colProductName;
        private DataGridViewTextBoxColumn colSerialNumber;
        private DataGridViewTextBoxColumn colHostID;
        private DataGridViewTextBoxColumn colTotal;
        private DataGridViewTextBoxColumn colExpires;
        private DataGridViewTextBoxColumn colBlank;
        private Label labelPromptImport;

        /// <summary>
        /// Throws InvalidCastException unless the parent page is a StepControl, because
        /// NavigateToNextPageApproved needs the stepper to change the following pages.
        /// </summary>
        public PageRehostSelectActivations(PageBase parentPage, IUserActionHandler actionHandler) : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
            this.stepper = base.ParentPage as StepControl;
            if (this.stepper == null)
            {
                throw new InvalidCastException("Parent of PageRehostSelectActivations must derive from StepControl");
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Fires once an edit is committed, including each check-box toggle, and asks listeners to
        /// re-evaluate whether Next is enabled; any exception from posting is swallowed.
        /// </summary>
        private void gridSelect_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
            }
            catch
            {
            }
        }

        /// <summary>
        /// A check-box change normally stays uncommitted until the cell loses focus, so committing
        /// here makes CellValueChanged fire on the click itself.
        /// </summary>
        private void gridSelect_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            this.gridSelect.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        /// <summary>
        /// Builds the controls: a prompt label, the selection grid with one editable check-box
        /// column and read-only text columns, and the import button with its label; colBlank fills
        /// the leftover width.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(PageRehostSelectActivations));
            DataGridViewCellStyle style = new DataGridViewCellStyle();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelPrompt = new Label();
            this.gridSelect = new CustomDataGrid();
            this.colSelect = new DataGridViewCheckBoxColumn();
            this.colProductName = new DataGridViewTextBoxColumn();
            this.colSerialNumber = new DataGridViewTextBoxColumn();
            this.colHostID = new DataGridViewTextBoxColumn();
            this.colTotal = new DataGridViewTextBoxColumn();
            this.colExpires = new DataGridViewTextBoxColumn();
            this.colBlank = new DataGridViewTextBoxColumn();
            this.flowLayoutPanelImport = new FlowLayoutPanel();
            this.buttonImport = new Button();
            this.labelPromptImport = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize) this.gridSelect).BeginInit();
            this.flowLayoutPanelImport.SuspendLayout();
            base.SuspendLayout();
            manager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelPrompt, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.gridSelect, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanelImport, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelPromptImport, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            manager.ApplyResources(this.labelPrompt, "labelPrompt");
            this.labelPrompt.Name = "labelPrompt";
            this.gridSelect.Columns.AddRange(new DataGridViewColumn[] { this.colSelect, this.colProductName, this.colSerialNumber, this.colHostID, this.colTotal, this.colExpires, this.colBlank });
            style.Alignment = DataGridViewContentAlignment.MiddleLeft;
            style.BackColor = SystemColors.Window;
            style.Font = new System.Drawing.Font("Arial", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            style.ForeColor = System.Drawing.Color.Black;
            style.SelectionBackColor = SystemColors.Highlight;
            style.SelectionForeColor = SystemColors.HighlightText;
            style.WrapMode = DataGridViewTriState.False;
            this.gridSelect.DefaultCellStyle = style;
            manager.ApplyResources(this.gridSelect, "gridSelect");
            this.gridSelect.Name = "gridSelect";
            this.gridSelect.CellValueChanged += new DataGridViewCellEventHandler(this.gridSelect_CellValueChanged);
            this.gridSelect.CurrentCellDirtyStateChanged += new EventHandler(this.gridSelect_CurrentCellDirtyStateChanged);
            this.colSelect.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colSelect, "colSelect");
            this.colSelect.Name = "colSelect";
            this.colProductName.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colProductName, "colProductName");
            this.colProductName.Name = "colProductName";
            this.colProductName.ReadOnly = true;
            this.colSerialNumber.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colSerialNumber, "colSerialNumber");
            this.colSerialNumber.Name = "colSerialNumber";
            this.colSerialNumber.ReadOnly = true;
            this.colHostID.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colHostID, "colHostID");
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            this.colTotal.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colTotal, "colTotal");
            this.colTotal.Name = "colTotal";
            this.colTotal.ReadOnly = true;
            this.colExpires.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            manager.ApplyResources(this.colExpires, "colExpires");
            this.colExpires.Name = "colExpires";
            this.colExpires.ReadOnly = true;
            this.colBlank.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            manager.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            manager.ApplyResources(this.flowLayoutPanelImport, "flowLayoutPanelImport");
            this.flowLayoutPanelImport.Controls.Add(this.buttonImport);
            this.flowLayoutPanelImport.Name = "flowLayoutPanelImport";
            manager.ApplyResources(this.buttonImport, "buttonImport");
            this.buttonImport.BackColor = SystemColors.Control;
            this.buttonImport.Name = "buttonImport";
            this.buttonImport.UseVisualStyleBackColor = false;
            this.buttonImport.Click += new EventHandler(this.buttonImport_Click);
            manager.ApplyResources(this.labelPromptImport, "labelPromptImport");
            this.labelPromptImport.Name = "labelPromptImport";
            manager.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            base.Controls.Add(this.tableLayoutPanel1);
            base.Name = "PageRehostSelectActivations";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize) this.gridSelect).EndInit();
            this.flowLayoutPanelImport.ResumeLayout(false);
            this.flowLayoutPanelImport.PerformLayout();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Returning false keeps the wizard on this page; the rehost itself runs here, not on a
        /// later page.
        /// </summary>
        public override bool NavigateToNextPageApproved()
        {
            RehostList rehostList = new RehostList();
            // Only rows whose check box holds true and whose Tag is a RehostInfo are collected; a
            // null cell value counts as unticked.
            foreach (DataGridViewRow row in (IEnumerable) this.gridSelect.Rows)
            {
                bool? nullable = (bool?) row.Cells["colSelect"].Value;
                if (((nullable.GetValueOrDefault() != false) && nullable.HasValue) && (row.Tag is RehostInfo))
                {
                    rehostList.Add(row.Tag as RehostInfo);
                }
            }
            // In the other-computer mode the transport file named earlier is read and written back
            // before the rehost; a TransportFileException shows its message and blocks navigation.
            if (this.actionHandler.OnGetRehostConnectionType() == ConnectionType.InternetOnAnotherComputer)
            {
                try
                {
                    TransportFile file = new TransportFile(this.actionHandler.OnGetRehostTransportFile());
                    file.Read();
                    file.Write();
                }
                catch (TransportFileException exception)
                {
                    MessageBox.Show(this, exception.Message, Strings.CaptionTransportFileError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
            }
            RehostResult result = this.actionHandler.OnRehost(this, rehostList);
            // Only the this-computer path picks its end page from the result: FailButContinue
            // shows the failure page with the error text, and any other code shows the success
            // page.
            if (this.actionHandler.OnGetRehostConnectionType() == ConnectionType.InternetOnThisComputer)
            {
                if (RehostResultCode.FailButContinue == result.Code)
                {
                    this.stepper.SetFutureSteps(new PageBaseStepper[] { new PageRehostEndInternetFail(this.stepper, this.actionHandler, result.ErrorMessage) });
                }
                else
                {
                    this.stepper.SetFutureSteps(new PageBaseStepper[] { new PageRehostEndInternetSuccess(this.stepper, this.actionHandler) });
                }
            }
            // FailAndRetry keeps the user here to try again; every other result code lets the
            // wizard move on.
            return (result.Code != RehostResultCode.FailAndRetry);
        }

        /// <summary>
        /// Runs each time the page is shown, so the grid is rebuilt from the activation files and
        /// earlier ticks and imports are dropped.
        /// </summary>
        public override void PageDidBecomeActive()
        {
            // Import controls are hidden in the other-computer mode, which already uses a
            // transport file chosen on an earlier page.
            if (this.actionHandler.OnGetRehostConnectionType() == ConnectionType.InternetOnAnotherComputer)
            {
                this.labelPromptImport.Hide();
                this.buttonImport.Hide();
            }
            else
            {
                this.labelPromptImport.Show();
                this.buttonImport.Show();
            }
            // The prompt names the following page, taken from NextPageNavigationTitle.
            this.labelPrompt.Text = string.Format(Strings.RehostSelectActivationsPrompt, this.NextPageNavigationTitle);
            RehostList list = this.actionHandler.OnGetRehostListFromActivationFiles();
            this.PopulateGrid(list);
        }

        /// <summary>
        /// Merges activations from a chosen transport file into the grid. If the dialog is
        /// cancelled, nothing changes.
        /// </summary>
        private void buttonImport_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog {
                Multiselect = false,
                FileName = Strings.DefaultTransportFileName,
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory),
                DefaultExt = "xml",
                Filter = string.Format("{0} (*.xml)|*.xml", Strings.XmlFiles),
                AddExtension = true
            };
            DialogResult result = dlg.ShowDialog(this);
            if (result != DialogResult.OK)
            {
                return;
            }
            TransportFile transportFile = new TransportFile(dlg.FileName);
            // Reading is retried until it succeeds or the user picks Cancel in the error box,
            // which leaves the grid unchanged.
            while (true)
            {
                try
                {
                    transportFile.Read();
                    break;
                }
                catch (TransportFileException exception)
                {
                    if (DialogResult.Cancel == MessageBox.Show(this, exception.Message, Strings.CaptionTransportFileError, MessageBoxButtons.RetryCancel, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1))
                    {
                        return;
                    }
                }
            }
            // list gathers every current row plus the imported entries in that order; list2
            // remembers which current rows were ticked so the ticks survive the rebuild.
            RehostList list = new RehostList();
            RehostList list2 = new RehostList();
            foreach (DataGridViewRow row in (IEnumerable) this.gridSelect.Rows)
            {
                if (row.Tag is RehostInfo)
                {
                    RehostInfo tag = row.Tag as RehostInfo;
                    list.Add(tag);
                    bool? nullable = (bool?) row.Cells["colSelect"].Value;
                    if ((nullable.GetValueOrDefault() != false) && nullable.HasValue)
                    {
                        list2.Add(tag);
                    }
                }
            }
            // Imported entries are appended with RehostList.Add after the existing ones.
            foreach (RehostInfo info2 in transportFile.RehostList)
            {
                list.Add(info2);
            }
            this.PopulateGrid(list);
            // After PopulateGrid clears and refills the rows, each row whose RehostInfo compares
            // == to a remembered one is ticked again; rows marked deleted are ticked by
            // PopulateGrid anyway.
            foreach (DataGridViewRow row2 in (IEnumerable) this.gridSelect.Rows)
            {
                RehostInfo info3 = row2.Tag as RehostInfo;
                foreach (RehostInfo info4 in list2)
                {
                    if (info3 == info4)
                    {
                        row2.Cells["colSelect"].Value = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Clears and refills the grid from list in order, one row per RehostInfo, then posts
        /// "NextStepEnableUpdated" so the Next state matches the new rows.
        /// </summary>
        private void PopulateGrid(RehostList list)
        {
            this.gridSelect.Rows.Clear();
            foreach (RehostInfo info in list)
            {
                int index = this.gridSelect.Rows.Add();
                DataGridViewRow row = this.gridSelect.Rows[index];
                row.Tag = info;
                row.Cells["colProductName"].Value = info.ProductName;
                row.Cells["colSerialNumber"].Value = info.SerialNumber;
                row.Cells["colHostID"].Value = info.HostID;
                // A quantity of 0 or less shows the not-applicable text instead of a number, e.g.
                // 5 shows 5 and 0 shows the abbreviation.
                if (info.Quantity > 0)
                {
                    row.Cells["colTotal"].Value = new IntString((long) info.Quantity);
                }
                else
                {
                    row.Cells["colTotal"].Value = new IntString(Strings.NotApplicableAbbr);
                }
                // With no expiration the Expires cell stays empty.
                DateTime? expiration = info.Expiration;
                if (expiration.HasValue)
                {
                    expiration = info.Expiration;
                    row.Cells["colExpires"].Value = expiration.Value.ToShortDateString();
                }
                // Deleted activations start ticked and are drawn de-emphasized.
                if (info.HasBeenDeleted)
                {
                    row.Cells["colSelect"].Value = true;
                    CustomDataGrid.SetRowState(row, CustomDataGrid.RowState.Deemphasized);
                }
            }
            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
        }

        public override string PageNavigationTitle =>
            Strings.NavTitleRehostSelect;

        /// <summary>
        /// True only when at least one row's check box holds true; an empty grid, null values or
        /// non-bool values all leave Next disabled.
        /// </summary>
        public override bool IsNextStepEnabled
        {
            get
            {
                bool flag = false;
                if (this.gridSelect.Rows.Count >= 1)
                {
                    foreach (DataGridViewRow row in (IEnumerable) this.gridSelect.Rows)
                    {
                        bool? nullable = row.Cells["colSelect"].Value as bool?;
                        if ((nullable.GetValueOrDefault() != false) && nullable.HasValue)
                        {
                            flag = true;
                            break;
                        }
                    }
                }
                return flag;
            }
        }

        public override PageID GetPageID =>
            PageID.RehostSelectActivations;
    }
}
