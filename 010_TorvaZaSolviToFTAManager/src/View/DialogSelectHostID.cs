/*
 * Shows a modal list of host IDs and lets the user pick one, which callers read through
 * SelectedHostID unless the dialog was cancelled. The constructor subscribes OnHostIDsRefreshed to
 * "HostIDsUpdated" and then asks the action handler for a refresh; that handler is what fills the
 * grid. Each grid row carries its HostIDInfo in Tag, and selection, double-click and
 * SelectedHostID all read it back from there. Each refresh rebuilds the rows and restores the
 * earlier selection by host ID. Dispose unregisters the observer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.ExceptionManagement;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class DialogSelectHostID : Form
    {
        /// <summary>
        /// Supplies the refresh request, the host ID file operations and
        /// IsDownloadingForThisComputer, which decides which rows, prompt and Import button appear.
        /// </summary>
        private IUserActionHandler actionHandler;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDescription;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label labelPrompt;
        private CustomDataGrid dataGridHostIDs;
        private System.Windows.Forms.DataGridViewTextBoxColumn colName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colHostID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colBlank;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button buttonImport;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonSelect;

        public DialogSelectHostID(IUserActionHandler actionHandler, string hostIDString)
        {
            InitializeComponent();

            this.actionHandler = actionHandler;

            // The subscription has to come before OnHostIDRefreshRequest, or the refresh result
            // could arrive with nobody listening. If the notification is delivered synchronously,
            // the grid is already filled when SetSelectedHostID runs below.
            NotificationCenter.AddObserver(OnHostIDsRefreshed, "HostIDsUpdated");

            actionHandler.OnHostIDRefreshRequest();

            if (actionHandler.IsDownloadingForThisComputer)
            {
                buttonImport.Visible = false;
                labelPrompt.Text = Strings.PromptSelectHostIDWithoutImport;
            }
            else
            {
                buttonImport.Visible = true;
                labelPrompt.Text = Strings.PromptSelectHostIDWithImport;
            }

            SetSelectedHostID(hostIDString);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unregisters this form so that later "HostIDsUpdated" posts no longer call
                // OnHostIDsRefreshed on a disposed grid.
                NotificationCenter.RemoveObserver(this);
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Moving CurrentCell selects the whole row because the grid uses FullRowSelect. A null or
        /// empty string picks the first row of the preferred type: AllNodes when downloading for
        /// this computer, otherwise AllBackplanes. A non-empty string picks the first row whose
        /// info IsDuplicateOf it. If no row matches, the current selection is left unchanged.
        /// </summary>
        private void SetSelectedHostID(string hostIDString)
        {
            // No specfic HostID to select
            if (String.IsNullOrEmpty(hostIDString))
            {
                // If this is an offline activation for the local computer, select All-Nodes
                HostIDType preferredIDType = (actionHandler.IsDownloadingForThisComputer) ?
                    HostIDType.AllNodes : HostIDType.AllBackplanes;

                foreach (DataGridViewRow row in dataGridHostIDs.Rows)
                {
                    HostIDInfo info = row.Tag as HostIDInfo;
                    // A row whose Tag is not a HostIDInfo ends the scan instead of being skipped.
                    if (info == null)
                        break;

                    if (info.Type == preferredIDType)
                    {
                        dataGridHostIDs.CurrentCell = row.Cells["colHostID"];
                        break;
                    }
                }
            }
            else
            {
                // Try and select HostID specified
                foreach (DataGridViewRow row in dataGridHostIDs.Rows)
                {
                    HostIDInfo info = row.Tag as HostIDInfo;
                    if (info == null)
                        break;

                    if (info.IsDuplicateOf(hostIDString))
                    {
                        dataGridHostIDs.CurrentCell = row.Cells["colHostID"];
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// MultiSelect is off, so at most one row is selected. Returns its tag, or null when no row
        /// is selected or the tag is not a HostIDInfo.
        /// </summary>
        private HostIDInfo GetSelectedHostID()
        {
            if (dataGridHostIDs.SelectedRows.Count < 1)
                return null;

            return dataGridHostIDs.SelectedRows[0].Tag as HostIDInfo;
        }

        public HostIDInfo SelectedHostID
        {
            get
            {
                // The Cancel button and Escape (through CancelButton) both produce
                // DialogResult.Cancel, so callers get null. Any other result, including OK from
                // Select or a double-click, returns the selected row's info.
                if (DialogResult.Cancel == this.DialogResult)
                    return null;

                return GetSelectedHostID();
            }
        }

        /// <summary>
        /// For a local ID with no name, the name cell shows the localized "this computer" text
        /// instead of an empty cell.
        /// </summary>
        private void AddRowWithHostID(HostIDInfo hostID, bool isLocal)
        {
            int newRowIndex = dataGridHostIDs.Rows.Add();
            DataGridViewRow row = dataGridHostIDs.Rows[newRowIndex];

            row.Tag = hostID;
            row.Cells["colName"].Value = hostID.Name;
            row.Cells["colHostID"].Value = hostID.HostID;
            row.Cells["colDescription"].Value = hostID.UnformattedDescription;   // Add the unformatted description

            // We need to do localization for the specific computer name here
            if (isLocal && String.IsNullOrEmpty(hostID.Name))
                row.Cells["colName"].Value = Strings.ThisComputer;
        }

        /// <summary>
        /// Rebuilds every row from the notification's "LocalHostIDs" and "ImportedHostIDs" lists.
        /// The selection is captured before Rows.Clear, which drops it, and restored by host ID
        /// afterwards. Local AllNodes IDs appear only when downloading for this computer, and
        /// imported IDs appear only when not. Example: when not downloading for this computer,
        /// local IDs of types AllNodes and AllBackplanes yield just the AllBackplanes row.
        /// </summary>
        private void OnHostIDsRefreshed(Object sender, NotificationEventArgs e)
        {
            bool nameColUsed = false;

            HostIDInfo selectedInfo = GetSelectedHostID();

            dataGridHostIDs.Rows.Clear();

            // Add all local host IDs
            HostIDList localHostIDs = e["LocalHostIDs"] as HostIDList;
            if (localHostIDs != null)
            {
                foreach (HostIDInfo hostIDInfo in localHostIDs)
                {
                    // The node ID can only be selected from a local ID when offline activation
                    // for this computer.
                    if (actionHandler.IsDownloadingForThisComputer || (hostIDInfo.Type != HostIDType.AllNodes))
                    {
                        AddRowWithHostID(hostIDInfo, true);
                        nameColUsed |= !String.IsNullOrEmpty(hostIDInfo.Name);
                    }
                }
            }

            // Add all imported HostIDs
            if (!actionHandler.IsDownloadingForThisComputer)
            {
                HostIDList importedHostIDs = e["ImportedHostIDs"] as HostIDList;
                if (importedHostIDs != null)
                {
                    foreach (HostIDInfo hostIDInfo in importedHostIDs)
                    {
                        AddRowWithHostID(hostIDInfo, false);
                        nameColUsed |= !String.IsNullOrEmpty(hostIDInfo.Name);
                    }
                }
            }

            // Only a non-empty Name counts. An unnamed local row still shows the "this computer"
            // text, yet if every row is like that the column is hidden.
            colName.Visible = nameColUsed;

            if (selectedInfo != null)
                SetSelectedHostID(selectedInfo.HostID);
        }

        /// <summary>
        /// Takes an XML file from the user and passes its directory and file name separately to the
        /// action handler before asking it to read the file. Cancelling the file dialog changes
        /// nothing. A TransportFileException is shown in an error box and the dialog stays open.
        /// </summary>
        private void buttonImport_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();

            dlg.Multiselect = false;
            dlg.FileName = Strings.DefaultTransportFileName;
            dlg.InitialDirectory = actionHandler.GetDefaultHostIDFileLocation();
            dlg.DefaultExt = "xml";
            dlg.Filter = String.Format("{0} (*.xml)|*.xml", Strings.XmlFiles);
            dlg.AddExtension = true;

            DialogResult result = dlg.ShowDialog(this);
            if (result != DialogResult.OK)
                return;

            string filePath = System.IO.Path.GetDirectoryName(dlg.FileName);
            string fileName = System.IO.Path.GetFileName(dlg.FileName);

            actionHandler.OnSetHostIDTransportFilePath(filePath);
            actionHandler.OnSetHostIDTransportFileName(fileName);

            try
            {
                actionHandler.OnReadHostIDFile(true);
            }
            catch (TransportFileException ex)
            {
                MessageBox.Show(this, ex.Message, Strings.HostIDFileErrorCaption,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Accepts the dialog with OK when a data row is double-clicked. Header clicks (RowIndex
        /// -1), out-of-range indexes and untagged rows are ignored. Any exception is passed to
        /// ExceptionManager.SwallowException instead of propagating.
        /// </summary>
        private void dataGridHostIDs_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.RowIndex < 0)
                    return;

                if (e.RowIndex >= dataGridHostIDs.Rows.Count)
                    return;

                DataGridViewRow row = dataGridHostIDs.Rows[e.RowIndex];
                HostIDInfo info = row.Tag as HostIDInfo;
                if (info == null) return;

                this.DialogResult = DialogResult.OK;
                Close();
            }
            catch (System.Exception ex)
            {
                ExceptionManager.SwallowException(ex);
            }
        }

        /// <summary>
        /// The grid is read-only with single full-row selection. Select returns OK and acts as
        /// AcceptButton, so Enter confirms; Cancel returns Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DialogSelectHostID));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.labelPrompt = new System.Windows.Forms.Label();
            this.dataGridHostIDs = new CustomDataGrid();
            this.colName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colHostID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colBlank = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonImport = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonSelect = new System.Windows.Forms.Button();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridHostIDs)).BeginInit();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelPrompt, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.dataGridHostIDs, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.panelButtons, 0, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // labelPrompt
            // 
            resources.ApplyResources(this.labelPrompt, "labelPrompt");
            this.labelPrompt.Name = "labelPrompt";
            // 
            // dataGridHostIDs
            // 
            this.dataGridHostIDs.AllowUserToDeleteRows = false;
            this.dataGridHostIDs.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colName,
            this.colHostID,
            this.colDescription,
            this.colBlank});
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9.75F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridHostIDs.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dataGridHostIDs, "dataGridHostIDs");
            this.dataGridHostIDs.MultiSelect = false;
            this.dataGridHostIDs.Name = "dataGridHostIDs";
            this.dataGridHostIDs.ReadOnly = true;
            this.dataGridHostIDs.RowHeadersVisible = false;
            this.dataGridHostIDs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridHostIDs.StandardTab = true;
            this.dataGridHostIDs.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridHostIDs_CellDoubleClick);
            // 
            // colName
            // 
            this.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colName, "colName");
            this.colName.Name = "colName";
            this.colName.ReadOnly = true;
            // 
            // colHostID
            // 
            this.colHostID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colHostID, "colHostID");
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            // 
            // colDescription
            // 
            this.colDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colDescription, "colDescription");
            this.colDescription.Name = "colDescription";
            this.colDescription.ReadOnly = true;
            // 
            // colBlank
            // 
            this.colBlank.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.buttonImport);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonSelect);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // buttonImport
            // 
            resources.ApplyResources(this.buttonImport, "buttonImport");
            this.buttonImport.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonImport.Name = "buttonImport";
            this.buttonImport.UseVisualStyleBackColor = false;
            this.buttonImport.Click += new System.EventHandler(this.buttonImport_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = false;
            // 
            // buttonSelect
            // 
            resources.ApplyResources(this.buttonSelect, "buttonSelect");
            this.buttonSelect.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonSelect.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonSelect.Name = "buttonSelect";
            this.buttonSelect.UseVisualStyleBackColor = false;
            // 
            // DialogSelectHostID
            // 
            this.AcceptButton = this.buttonSelect;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.tableLayoutPanel1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DialogSelectHostID";
            this.ShowInTaskbar = false;
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridHostIDs)).EndInit();
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
