/*
 * Shows the outcome of a rehost done over this computer's internet connection. Each time the page
 * becomes active, it asks the action handler for the rehost results and fills one read-only grid
 * row per product. It then sets the prompt to a full or partial success message, depending on
 * whether any result carries an error.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageRehostEndInternetSuccess : PageBaseStepper
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelPrompt;
        private CustomDataGrid gridRehost;
        private DataGridViewTextBoxColumn colProductName;
        private DataGridViewTextBoxColumn colSerialNumber;
        private DataGridViewTextBoxColumn colHostID;
        private DataGridViewTextBoxColumn colResult;
        private DataGridViewTextBoxColumn colBlank;

        public PageRehostEndInternetSuccess(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleRehostEndInternetSuccess; }
        }

        public override PageID GetPageID
        {
            get { return PageID.RehostEndInternetSuccess; }
        }

        /// <summary>
        /// Rebuilds the grid from scratch on every activation. With a null list it returns early
        /// and leaves whatever the grid and prompt showed before. An empty list clears the grid and
        /// reports total success.
        /// </summary>
        public override void PageDidBecomeActive()
        {
            ClearHistory();

            RehostList results = actionHandler.OnGetRehostResults();
            if (results == null)
                return;

            bool hasError = false;

            this.gridRehost.Rows.Clear();
            foreach (RehostInfo result in results)
            {
                int iRow = this.gridRehost.Rows.Add();

                DataGridViewRow row = this.gridRehost.Rows[iRow];

                // Cells are looked up by the column Name set in InitializeComponent, so renaming a
                // column there breaks these lookups.
                row.Cells["colProductName"].Value = result.ProductName;
                row.Cells["colSerialNumber"].Value = result.SerialNumber;
                row.Cells["colHostID"].Value = result.HostID;

                // A non-empty Error replaces the success text and also sets the row's ErrorText.
                // For example, three results with one error give three rows and the
                // partial-success prompt.
                if (!String.IsNullOrEmpty(result.Error))
                {
                    row.Cells["colResult"].Value = result.Error;
                    row.ErrorText = result.Error;
                    hasError = true;
                }
                else
                {
                    row.Cells["colResult"].Value = Strings.RehostSuccess;
                }
            }
            if(hasError)
                this.labelPrompt.Text = Strings.RehostEndNotTotalSuccess;
            else
                this.labelPrompt.Text = Strings.RehostEndTotalSuccess;

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PageRehostEndInternetSuccess));
            DataGridViewCellStyle cellStyle = new DataGridViewCellStyle();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelPrompt = new Label();
            this.gridRehost = new CustomDataGrid();
            this.colProductName = new DataGridViewTextBoxColumn();
            this.colSerialNumber = new DataGridViewTextBoxColumn();
            this.colHostID = new DataGridViewTextBoxColumn();
            this.colResult = new DataGridViewTextBoxColumn();
            this.colBlank = new DataGridViewTextBoxColumn();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize)(this.gridRehost)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelPrompt, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.gridRehost, 0, 1);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // labelPrompt
            // 
            resources.ApplyResources(this.labelPrompt, "labelPrompt");
            this.labelPrompt.Name = "labelPrompt";
            // 
            // gridRehost
            // 
            this.gridRehost.Columns.AddRange(new DataGridViewColumn[] {
                this.colProductName,
                this.colSerialNumber,
                this.colHostID,
                this.colResult,
                this.colBlank});
            cellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            cellStyle.BackColor = SystemColors.Window;
            cellStyle.Font = new Font("Arial", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            cellStyle.ForeColor = Color.Black;
            cellStyle.SelectionBackColor = SystemColors.Highlight;
            cellStyle.SelectionForeColor = SystemColors.HighlightText;
            cellStyle.WrapMode = DataGridViewTriState.False;
            this.gridRehost.DefaultCellStyle = cellStyle;
            resources.ApplyResources(this.gridRehost, "gridRehost");
            this.gridRehost.Name = "gridRehost";
            // 
            // colProductName
            // 
            this.colProductName.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colProductName, "colProductName");
            this.colProductName.Name = "colProductName";
            this.colProductName.ReadOnly = true;
            // 
            // colSerialNumber
            // 
            this.colSerialNumber.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colSerialNumber, "colSerialNumber");
            this.colSerialNumber.Name = "colSerialNumber";
            this.colSerialNumber.ReadOnly = true;
            // 
            // colHostID
            // 
            this.colHostID.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colHostID, "colHostID");
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            // 
            // colResult
            // 
            this.colResult.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colResult, "colResult");
            this.colResult.Name = "colResult";
            this.colResult.ReadOnly = true;
            // 
            // colBlank
            // 
            this.colBlank.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            // 
            // PageRehostEndInternetSuccess
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageRehostEndInternetSuccess";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize)(this.gridRehost)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
