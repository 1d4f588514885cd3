/*
 * Final page of a rehost done without internet access. It lists each product with its rehost code,
 * fills the support phone number into the prompt, and prints the results on request. The grid is
 * refilled from the action handler each time the page becomes active. Printing asks the handler
 * again rather than reading the grid.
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
    public class PageRehostEndNoInternet : PageBaseStepper
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelPrompt;
        private CustomDataGrid gridRehost;
        private DataGridViewTextBoxColumn colProductName;
        private DataGridViewTextBoxColumn colSerialNumber;
        private DataGridViewTextBoxColumn colHostID;
        private DataGridViewTextBoxColumn colRehostCode;
        private DataGridViewTextBoxColumn colBlank;
        private Panel panel1;
        private Button buttonPrint;
        private RichTextBoxPrintCtrl richTextCompletion;

        public PageRehostEndNoInternet(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();

            // The prompt text comes from resources. Only when it contains a {0} placeholder is the
            // support phone number from the shared AppPreference inserted.
            if (this.labelPrompt.Text.Contains("{0}"))
            {
                this.labelPrompt.Text = String.Format(this.labelPrompt.Text,
                    Singleton<AppPreference>.SharedInstance.SupportPhoneNumber);
            }
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleRehostEndNoInternet; }
        }

        public override PageID GetPageID
        {
            get { return PageID.RehostEndNoInternet; }
        }

        /// <summary>
        /// A null result list leaves the grid untouched. Otherwise every row is rebuilt, and an
        /// error only marks the row through ErrorText, since this grid has no result column.
        /// </summary>
        public override void PageDidBecomeActive()
        {
            ClearHistory();

            RehostList results= actionHandler.OnGetRehostResults();
            if (results == null)
                return;

            this.gridRehost.Rows.Clear();
            foreach (RehostInfo result in results)
            {
                int iRow = this.gridRehost.Rows.Add();

                DataGridViewRow row = this.gridRehost.Rows[iRow];

                row.Cells["colProductName"].Value = result.ProductName;
                row.Cells["colSerialNumber"].Value = result.SerialNumber;
                row.Cells["colHostID"].Value = result.HostID;
                row.Cells["colRehostCode"].Value = result.RehostCode;
                if (!String.IsNullOrEmpty(result.Error))
                    row.ErrorText = result.Error;
            }
        }

        /// <summary>
        /// Each click hands the handler's current results and the read-only completion text box to
        /// a new RehostPrinter.
        /// </summary>
        private void buttonPrint_Click(object sender, EventArgs e)
        {
            RehostPrinter printer = new RehostPrinter(Strings.PrintDocRehost, this.richTextCompletion);
            printer.Print(actionHandler.OnGetRehostResults());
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
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PageRehostEndNoInternet));
            DataGridViewCellStyle cellStyle = new DataGridViewCellStyle();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelPrompt = new Label();
            this.gridRehost = new CustomDataGrid();
            this.colProductName = new DataGridViewTextBoxColumn();
            this.colSerialNumber = new DataGridViewTextBoxColumn();
            this.colHostID = new DataGridViewTextBoxColumn();
            this.colRehostCode = new DataGridViewTextBoxColumn();
            this.colBlank = new DataGridViewTextBoxColumn();
            this.panel1 = new Panel();
            this.richTextCompletion = new RichTextBoxPrintCtrl();
            this.buttonPrint = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize)(this.gridRehost)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelPrompt, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.gridRehost, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // labelPrompt
            // 
            resources.ApplyResources(this.labelPrompt, "labelPrompt");
            this.labelPrompt.Name = "labelPrompt";
            // 
            // gridRehost
            // 
            this.gridRehost.AllowUserToDeleteRows = false;
            this.gridRehost.Columns.AddRange(new DataGridViewColumn[] {
                this.colProductName,
                this.colSerialNumber,
                this.colHostID,
                this.colRehostCode,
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
            this.gridRehost.ReadOnly = true;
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
            // colRehostCode
            // 
            this.colRehostCode.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colRehostCode, "colRehostCode");
            this.colRehostCode.Name = "colRehostCode";
            this.colRehostCode.ReadOnly = true;
            // 
            // colBlank
            // 
            this.colBlank.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.richTextCompletion);
            this.panel1.Controls.Add(this.buttonPrint);
            this.panel1.Name = "panel1";
            // 
            // richTextCompletion
            // 
            resources.ApplyResources(this.richTextCompletion, "richTextCompletion");
            this.richTextCompletion.Name = "richTextCompletion";
            this.richTextCompletion.ReadOnly = true;
            // 
            // buttonPrint
            // 
            resources.ApplyResources(this.buttonPrint, "buttonPrint");
            this.buttonPrint.BackColor = SystemColors.ButtonFace;
            this.buttonPrint.Name = "buttonPrint";
            this.buttonPrint.UseVisualStyleBackColor = false;
            this.buttonPrint.Click += new EventHandler(this.buttonPrint_Click);
            // 
            // PageRehostEndNoInternet
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageRehostEndNoInternet";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize)(this.gridRehost)).EndInit();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
