/*
 * Records the manual activations created during this step and lets the user print them. Add asks
 * the action handler for a new ManualActivationInfo and opens a modal creator dialog. Each
 * "ManualActivationFileWritten" notification then adds a row to the downloads grid, adds the file
 * name to the files grid, and appends an ActRequest to completedActivationList. Print hands that
 * list and the local activation folder to ActivationPrinter. Moving to the next page clears both
 * grids and the list.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;


namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageManualCreate : PageBaseStepper
    {
        /// <summary>
        /// One entry per handled notification, in the same order as the grid rows. It is replaced,
        /// not cleared, by NavigateToNextPageApproved.
        /// </summary>
        ActRequestList completedActivationList = new ActRequestList();
        ActivationPrinter activationPrinter;

        public PageManualCreate(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();

            NotificationCenter.AddObserver(new NotificationHandler(OnManualActivationFileWritten), "ManualActivationFileWritten");
            // Must follow InitializeComponent so that richTextCompletion already exists when it is
            // handed to the printer.
            activationPrinter = new ActivationPrinter(Strings.PrintDocActivationsCreated, richTextCompletion);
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
            get { return Strings.NavTitleGetNewActStepManualCreate; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationStepManualCreate; }
        }

        public override void PageDidBecomeActive()
        {
            // Re-read on every activation so a folder chosen through Browse or elsewhere shows up.
            labelActivationDirectory.Text = actionHandler.LocalActivationFolder;
        }

        /// <summary>
        /// Always approves. The reset means a later visit starts with empty grids and nothing to
        /// print.
        /// </summary>
        public override bool NavigateToNextPageApproved()
        {
            dataGridFiles.Rows.Clear();
            dataGridDownloads.Rows.Clear();
            completedActivationList = new ActRequestList();
            return true;
        }

        ///////////////////////////////////////////////////////////////////
        //
        //  Observer
        //
        ///////////////////////////////////////////////////////////////////

        void OnManualActivationFileWritten(object sender, NotificationEventArgs args)
        {
            ManualActivationInfo info = args["Info"] as ManualActivationInfo;

            // Notifications without a ManualActivationInfo are ignored, so no partial rows are
            // added.
            if (info == null)
            {
                return;
            }

            // Add the info to the current manual activations
            int index = dataGridDownloads.Rows.Add();
            DataGridViewRow row = dataGridDownloads.Rows[index];

            row.Cells["colProduct"].Value = info.ProductName;
            row.Cells["colSerialNumber"].Value = info.SerialNumber;
            // Zero activations means node-locked, and any other count means concurrent. Example: 0
            // gives NodeLocked with Qty "0", and 5 gives Concurrent with Qty "5".
            row.Cells["colType"].Value = info.NumberOfActivations == 0 ? Strings.NodeLocked : Strings.Concurrent;
            row.Cells["colHostID"].Value = info.HostID;
            row.Cells["colQty"].Value = info.NumberOfActivations.ToString();

            // Add the filename to the file list
            index = dataGridFiles.Rows.Add();
            row = dataGridFiles.Rows[index];
            row.Cells["colFile"].Value = info.FileName;

            // Add an item expected by the activation printer

            ActRequest ar = new ActRequest(info.SerialNumber, Strings.NotApplicableAbbr, info.HostID);

            ar.productDesc = info.ProductName;
            ar.numberRequest = info.NumberOfActivations;
            ar.filename = info.FileName;
            // Same rule as colType above, so the printed type matches the grid.
            ar.type = info.NumberOfActivations == 0 ? eLicenseType.NodeLocked : eLicenseType.Concurrent;

            completedActivationList.Add(ar);
        }


        // Browse for activation folder
        private void buttonBrowseActivationDirectory_Click(object sender, EventArgs e)
        {
            actionHandler.OnBrowseActivationDirectory(this);
        }

        // Add a new manual activation
        private void buttonAdd_Click(object sender, EventArgs e)
        {
            // Rows are added only by OnManualActivationFileWritten, not from the dialog's result
            // here.
            ManualActivationInfo info = actionHandler.OnCreateManualActivationRequest();

            DialogManualActivationCreator dlg = new DialogManualActivationCreator(actionHandler, info);
            dlg.ShowDialog(this);
        }

        private void buttonPrint_Click(object sender, EventArgs e)
        {
            // Prints whatever has built up since the last reset, including an empty list.
            activationPrinter.Print(completedActivationList, actionHandler.LocalActivationFolder);
        }

        #region Component Designer generated code

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOuter;
        private CustomDataGrid dataGridDownloads;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label labelActivationDirectory;
        private CustomDataGrid dataGridFiles;
        private System.Windows.Forms.DataGridViewTextBoxColumn colFile;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelButtons;
        private System.Windows.Forms.Button buttonAdd;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Button buttonPrint;
        private System.Windows.Forms.Button buttonBrowseActivationDirectory;
        private RichTextBoxPrintCtrl richTextCompletion;
        private System.Windows.Forms.DataGridViewTextBoxColumn colProduct;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSerialNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn colType;
        private System.Windows.Forms.DataGridViewTextBoxColumn colHostID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn colBlank;

        /// <summary>
        /// Both grids are read-only with row deletion turned off, so their rows stay aligned with
        /// completedActivationList. The column Name values are the keys used in row.Cells[...].
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageManualCreate));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
            this.buttonAdd = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonPrint = new System.Windows.Forms.Button();
            this.buttonBrowseActivationDirectory = new System.Windows.Forms.Button();
            this.richTextCompletion = new RichTextBoxPrintCtrl();
            this.dataGridDownloads = new CustomDataGrid();
            this.colProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSerialNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colHostID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colBlank = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.label3 = new System.Windows.Forms.Label();
            this.labelActivationDirectory = new System.Windows.Forms.Label();
            this.dataGridFiles = new CustomDataGrid();
            this.colFile = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tableLayoutPanelButtons = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelOuter.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridDownloads)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridFiles)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelOuter
            // 
            resources.ApplyResources(this.tableLayoutPanelOuter, "tableLayoutPanelOuter");
            this.tableLayoutPanelOuter.Controls.Add(this.buttonAdd, 0, 1);
            this.tableLayoutPanelOuter.Controls.Add(this.label2, 0, 6);
            this.tableLayoutPanelOuter.Controls.Add(this.tableLayoutPanel1, 0, 5);
            this.tableLayoutPanelOuter.Controls.Add(this.dataGridDownloads, 0, 0);
            this.tableLayoutPanelOuter.Controls.Add(this.label3, 0, 2);
            this.tableLayoutPanelOuter.Controls.Add(this.labelActivationDirectory, 0, 3);
            this.tableLayoutPanelOuter.Controls.Add(this.dataGridFiles, 0, 4);
            this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
            // 
            // buttonAdd
            // 
            resources.ApplyResources(this.buttonAdd, "buttonAdd");
            this.buttonAdd.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.UseVisualStyleBackColor = false;
            this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.buttonPrint);
            this.flowLayoutPanel1.Controls.Add(this.buttonBrowseActivationDirectory);
            this.flowLayoutPanel1.Controls.Add(this.richTextCompletion);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // buttonPrint
            // 
            resources.ApplyResources(this.buttonPrint, "buttonPrint");
            this.buttonPrint.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonPrint.Name = "buttonPrint";
            this.buttonPrint.UseVisualStyleBackColor = false;
            this.buttonPrint.Click += new System.EventHandler(this.buttonPrint_Click);
            // 
            // buttonBrowseActivationDirectory
            // 
            resources.ApplyResources(this.buttonBrowseActivationDirectory, "buttonBrowseActivationDirectory");
            this.buttonBrowseActivationDirectory.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonBrowseActivationDirectory.Name = "buttonBrowseActivationDirectory";
            this.buttonBrowseActivationDirectory.UseVisualStyleBackColor = false;
            this.buttonBrowseActivationDirectory.Click += new System.EventHandler(this.buttonBrowseActivationDirectory_Click);
            // 
            // richTextCompletion
            // 
            resources.ApplyResources(this.richTextCompletion, "richTextCompletion");
            this.richTextCompletion.Name = "richTextCompletion";
            this.richTextCompletion.ReadOnly = true;
            // 
            // dataGridDownloads
            // 
            this.dataGridDownloads.AllowUserToDeleteRows = false;
            this.dataGridDownloads.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colProduct,
            this.colSerialNumber,
            this.colType,
            this.colHostID,
            this.colQty,
            this.colBlank});
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridDownloads.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dataGridDownloads, "dataGridDownloads");
            this.dataGridDownloads.Name = "dataGridDownloads";
            this.dataGridDownloads.ReadOnly = true;
            this.dataGridDownloads.StandardTab = true;
            // 
            // colProduct
            // 
            this.colProduct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colProduct, "colProduct");
            this.colProduct.Name = "colProduct";
            this.colProduct.ReadOnly = true;
            // 
            // colSerialNumber
            // 
            this.colSerialNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colSerialNumber, "colSerialNumber");
            this.colSerialNumber.Name = "colSerialNumber";
            this.colSerialNumber.ReadOnly = true;
            // 
            // colType
            // 
            this.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colType, "colType");
            this.colType.Name = "colType";
            this.colType.ReadOnly = true;
            // 
            // colHostID
            // 
            this.colHostID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colHostID, "colHostID");
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            // 
            // colQty
            // 
            this.colQty.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            this.colQty.FillWeight = 30F;
            resources.ApplyResources(this.colQty, "colQty");
            this.colQty.Name = "colQty";
            this.colQty.ReadOnly = true;
            // 
            // colBlank
            // 
            this.colBlank.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // labelActivationDirectory
            // 
            resources.ApplyResources(this.labelActivationDirectory, "labelActivationDirectory");
            this.labelActivationDirectory.Name = "labelActivationDirectory";
            // 
            // dataGridFiles
            // 
            this.dataGridFiles.AllowUserToDeleteRows = false;
            this.dataGridFiles.ColumnHeadersVisible = false;
            this.dataGridFiles.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colFile});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridFiles.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.dataGridFiles, "dataGridFiles");
            this.dataGridFiles.Name = "dataGridFiles";
            this.dataGridFiles.ReadOnly = true;
            this.dataGridFiles.StandardTab = true;
            // 
            // colFile
            // 
            this.colFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colFile, "colFile");
            this.colFile.Name = "colFile";
            this.colFile.ReadOnly = true;
            // 
            // tableLayoutPanelButtons
            // 
            resources.ApplyResources(this.tableLayoutPanelButtons, "tableLayoutPanelButtons");
            this.tableLayoutPanelButtons.Name = "tableLayoutPanelButtons";
            // 
            // PageManualCreate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelOuter);
            this.Controls.Add(this.tableLayoutPanelButtons);
            this.Name = "PageManualCreate";
            this.tableLayoutPanelOuter.ResumeLayout(false);
            this.tableLayoutPanelOuter.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridDownloads)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridFiles)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
