/*
 * Shows the activation folder and the names of the licence files the handler reports, and lets the
 * user open that folder through the handler. The folder and the file list are both read again each
 * time the page becomes active.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Last step of an online activation: the licence files that were written, in the activation
    /// folder.
    /// </summary>
    public class PageShowDownloads : PageBaseStepper
    {
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelActivationDirectory;
        private CustomDataGrid dataGridFiles;
        private Button buttonBrowseActivationDirectory;

        public PageShowDownloads(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleGetNewActStep4; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationStep4; }
        }

        public override void PageDidBecomeActive()
        {
            this.labelActivationDirectory.Text = actionHandler.GetActivationFileDestination();
            // Cleared before the list is fetched, so a null list leaves an empty grid instead of
            // rows from an earlier activation.
            this.dataGridFiles.Rows.Clear();
            List<string> files = actionHandler.OnGetActivationFileList();
            if (files == null)
            {
                return;
            }
            foreach (string file in files)
            {
                // Each file name fills the single File column of a new row.
                this.dataGridFiles.Rows.Add(file);
            }
        }

        private void buttonBrowseActivationDirectory_Click(object sender, EventArgs e)
        {
            // The folder is fetched again here rather than read from the label, so the browser
            // starts at the handler's current destination.
            actionHandler.OnBrowseDirectory(this, actionHandler.GetActivationFileDestination());
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelActivationDirectory = new Label();
            this.dataGridFiles = new CustomDataGrid();
            this.buttonBrowseActivationDirectory = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.Dock = DockStyle.Fill;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.labelActivationDirectory, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.buttonBrowseActivationDirectory, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.dataGridFiles, 0, 2);
            this.labelActivationDirectory.AutoSize = true;
            this.buttonBrowseActivationDirectory.AutoSize = true;
            this.buttonBrowseActivationDirectory.Text = "Browse";
            this.buttonBrowseActivationDirectory.Click += new EventHandler(this.buttonBrowseActivationDirectory_Click);
            this.dataGridFiles.Dock = DockStyle.Fill;
            this.dataGridFiles.ReadOnly = true;
            this.dataGridFiles.Columns.Add("colFile", "File");
            this.dataGridFiles.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageShowDownloads";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
