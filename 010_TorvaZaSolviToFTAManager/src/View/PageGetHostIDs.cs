/*
 * Lists the machine's host IDs in a grid with a checkbox per row, lets the user edit each name,
 * and writes the checked entries to a host ID file when the user moves to the next step. When the
 * page becomes active it asks the action handler for a refresh. The result arrives as a
 * "HostIDsUpdated" notification, and OnHostIDsRefreshed rebuilds the grid while keeping earlier
 * check states by host ID. Checkbox clicks are committed at once, so CellValueChanged can post
 * "NextStepEnableUpdated" and the stepper re-reads IsNextStepEnabled. Names typed into the grid
 * are copied into the HostIDInfo objects held in row Tags before those objects are written or
 * shown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;


namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageGetHostIDs : PageBaseStepper
    {
        /// <summary>
        /// Last list received by OnHostIDsRefreshed. Each row Tag points at an item of this list,
        /// so UpdateHostIDNames edits these same objects.
        /// </summary>
        HostIDList hostIDs;
        /// <summary>
        /// Check state keyed by host ID text, kept across grid rebuilds. Entries are never removed,
        /// so a host ID that drops out and later returns gets its earlier state back.
        /// </summary>
        Dictionary<string, bool> hostIDSelections = new Dictionary<string, bool>();

        public PageGetHostIDs(PageBase parentPage, IUserActionHandler actionHandler) 
            : base(parentPage, actionHandler)
        {
            InitializeComponent();

            // Paired with RemoveObserver in Dispose.
            NotificationCenter.AddObserver(new NotificationHandler(OnHostIDsRefreshed), "HostIDsUpdated");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                NotificationCenter.RemoveObserver(this);
            }

             if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        ///////////////////////////////////////////////////////////////////
        //
        //  Implementation of abstract base class
        //
        ///////////////////////////////////////////////////////////////////

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleGetHostIDs; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationStepGetHostIDs; }
        }

        public override void PageDidBecomeActive()
        {
            // Requests a refresh every time the page is shown. The new list comes back through
            // OnHostIDsRefreshed.
            actionHandler.OnHostIDRefreshRequest();
        }

        public override bool IsNextStepEnabled
        {
            get
            {
                // True as soon as one row is checked, and false for an empty grid. The bool cast
                // relies on OnHostIDsRefreshed setting colSelected to a bool on every row.
                foreach (DataGridViewRow row in dataGridHostIDs.Rows)
                {
                    if ((bool)row.Cells["colSelected"].Value == true)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Rows whose Tag is not a HostIDInfo are skipped. Every other row's colName text
        /// overwrites that object's Name.
        /// </summary>
        private void UpdateHostIDNames()
        {
            // Check to see if someone is updating the host name in the
            // data grid and update the hostid info in the dataGridView.Tag
            foreach (DataGridViewRow row in dataGridHostIDs.Rows)
            {
                HostIDInfo info = row.Tag as HostIDInfo;

                if (info != null)
                {
                    info.Name = row.Cells["colName"].Value.ToString();
                }
            }
        }

        /// <summary>
        /// Syncs names, keeps only the checked host IDs, and writes them. It returns false without
        /// writing when none are checked, and false after showing the message when the write throws
        /// TransportFileException. Any other exception propagates. Example: with hosts A, B and C
        /// and only B checked, a one-item list is written and the method returns true.
        /// </summary>
        public override bool NavigateToNextPageApproved()
        {
            UpdateHostIDNames();

            // Collect all the selected host IDs then write the host ID file
            HostIDList list = new HostIDList();

            foreach (HostIDInfo info in hostIDs)
            {
                if (HostIDIsSelected(info.HostID) == true)
                {
                    list.Add(info);
                }
            }

            if (list.Count > 0)
            {
                try
                {
                    actionHandler.OnWriteHostIDFile(list);
                }
                catch (TorvaZa.SolviTo.FTACore.TransportFileException ex)
                {
                    MessageBox.Show(this, ex.Message, Strings.HostIDFileErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
            }
            else
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Linear search by host ID text in which the first matching row decides. If no row
        /// matches, the result is false.
        /// </summary>
        private bool HostIDIsSelected(string hostID)
        {
            foreach (DataGridViewRow row in dataGridHostIDs.Rows)
            {
                if (row.Cells["colHostID"].Value.ToString() == hostID)
                {
                    return (bool)row.Cells["colSelected"].Value;
                }
            }

            return false;
        }

        /// <summary>
        /// Saves current check states before anything else, so they are remembered even when the
        /// notification carries no list and the grid is left unchanged.
        /// </summary>
        private void OnHostIDsRefreshed(object sender, NotificationEventArgs e)
        {
            // Save the checked state for the current rows
            foreach (DataGridViewRow row in dataGridHostIDs.Rows)
            {
                bool isSelected = (bool)row.Cells["colSelected"].Value;
                this.hostIDSelections[(string)row.Cells["colHostID"].Value] = isSelected;
            }
            
            // Clear the grid and populate the new host IDs
            HostIDList newHostIDs = e["LocalHostIDs"] as HostIDList;

            if (newHostIDs == null)
            {
                return;
            }

            hostIDs = newHostIDs;

            // Clearing is safe because every check state was saved above.
            dataGridHostIDs.Rows.Clear();

            foreach (HostIDInfo info in hostIDs)
            {
                int index = dataGridHostIDs.Rows.Add();
                DataGridViewRow row = dataGridHostIDs.Rows[index];
                row.Tag = info;
                // Defaulting to false keeps a bool in every checkbox cell for the casts elsewhere.
                // Example: A checked and B unchecked, then a refresh returning B and C gives B
                // unchecked, C unchecked, and A still remembered.
                row.Cells["colSelected"].Value = false;
                row.Cells["colHostID"].Value = info.HostID;
                row.Cells["colDescription"].Value = info.Description;
                row.Cells["colName"].Value = info.Name;

                // Initialize checked state if known
                if (this.hostIDSelections.ContainsKey(info.HostID))
                {
                    row.Cells["colSelected"].Value = this.hostIDSelections[info.HostID];
                }
            }
        }

        private void buttonShowCollection_Click(object sender, EventArgs e)
        {
            try
            {
                // Names are synced first so the HostIDInfo objects carry the user's edits. A
                // TransportFileException from reading the file or from the dialog becomes a
                // message box.
                UpdateHostIDNames();
                HostIDList list = actionHandler.OnReadHostIDFile(false);

                DialogHostIDCollection dlg = new DialogHostIDCollection(actionHandler.OnGetHostIDFileSpec(), list);
                dlg.ShowDialog();
            }
            catch (TorvaZa.SolviTo.FTACore.TransportFileException ex)
            {
                MessageBox.Show(this, ex.Message, Strings.HostIDFileErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void dataGridHostIDs_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // Committing on each click makes CellValueChanged fire immediately, so Next is enabled
            // or disabled without the user leaving the cell.
            if (dataGridHostIDs.CurrentCell is DataGridViewCheckBoxCell)
            {
                // If the cell is dirty, CellValueChanged won't be
                // triggered, so force commit now.
                if (dataGridHostIDs.IsCurrentCellDirty)
                {
                    dataGridHostIDs.CommitEdit(DataGridViewDataErrorContexts.Commit);
                }
            }
        }

        /// <summary>
        /// Name edits also raise this event but are filtered out by the checkbox test. Any
        /// exception here is swallowed.
        /// </summary>
        private void dataGridHostIDs_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // If the index is out of range the new focus is outside of the grid so ignore.
                if (e.RowIndex < 0)
                {
                    return;
                }
                // Detect if the checkbox has been changed.
                if (dataGridHostIDs.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewCheckBoxCell)
                {
                    NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
                }
            }
            catch
            {
            }
        }

        #region Component Designer generated code

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOuter;
        private System.Windows.Forms.Label label1;
        private CustomDataGrid dataGridHostIDs;
        private System.Windows.Forms.Button buttonShowCollection;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.DataGridViewCheckBoxColumn colSelected;
        private System.Windows.Forms.DataGridViewTextBoxColumn colName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colHostID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn colBlank;
        private System.Windows.Forms.Label label3;

        /// <summary>
        /// The column Name values set here are the string keys used in row.Cells[...]. colHostID is
        /// read-only, which keeps the host ID keys stable. colBlank fills the leftover width.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageGetHostIDs));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.dataGridHostIDs = new CustomDataGrid();
            this.colSelected = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colHostID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colBlank = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.buttonShowCollection = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.tableLayoutPanelOuter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridHostIDs)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelOuter
            // 
            resources.ApplyResources(this.tableLayoutPanelOuter, "tableLayoutPanelOuter");
            this.tableLayoutPanelOuter.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanelOuter.Controls.Add(this.dataGridHostIDs, 0, 1);
            this.tableLayoutPanelOuter.Controls.Add(this.buttonShowCollection, 1, 2);
            this.tableLayoutPanelOuter.Controls.Add(this.label2, 0, 3);
            this.tableLayoutPanelOuter.Controls.Add(this.label3, 0, 2);
            this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.tableLayoutPanelOuter.SetColumnSpan(this.label1, 2);
            this.label1.Name = "label1";
            // 
            // dataGridHostIDs
            // 
            this.dataGridHostIDs.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colSelected,
            this.colName,
            this.colHostID,
            this.colDescription,
            this.colBlank});
            this.tableLayoutPanelOuter.SetColumnSpan(this.dataGridHostIDs, 2);
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridHostIDs.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dataGridHostIDs, "dataGridHostIDs");
            this.dataGridHostIDs.Name = "dataGridHostIDs";
            this.dataGridHostIDs.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridHostIDs_CellValueChanged);
            this.dataGridHostIDs.CurrentCellDirtyStateChanged += new System.EventHandler(this.dataGridHostIDs_CurrentCellDirtyStateChanged);
            // 
            // colSelected
            // 
            this.colSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colSelected, "colSelected");
            this.colSelected.Name = "colSelected";
            // 
            // colName
            // 
            this.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colName, "colName");
            this.colName.Name = "colName";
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
            // buttonShowCollection
            // 
            resources.ApplyResources(this.buttonShowCollection, "buttonShowCollection");
            this.buttonShowCollection.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonShowCollection.Name = "buttonShowCollection";
            this.buttonShowCollection.UseVisualStyleBackColor = false;
            this.buttonShowCollection.Click += new System.EventHandler(this.buttonShowCollection_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.tableLayoutPanelOuter.SetColumnSpan(this.label2, 2);
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // PageGetHostIDs
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.tableLayoutPanelOuter);
            this.Name = "PageGetHostIDs";
            this.tableLayoutPanelOuter.ResumeLayout(false);
            this.tableLayoutPanelOuter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridHostIDs)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
