/*
 * Shows a read-only dialog listing host IDs, one grid row per HostIDList entry, with the prompt
 * filled in from a file spec. The constructor must call InitializeComponent first, because that
 * creates the label and grid it then fills.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using TorvaZa.SolviTo.FTACore;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class DialogHostIDCollection : Form
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label labelPrompt;
        private CustomDataGrid dataGridHostIDs;
        private Button buttonOK;
        private DataGridViewTextBoxColumn colName;
        private DataGridViewTextBoxColumn colHostID;
        private DataGridViewTextBoxColumn colDescription;
        /// <summary>
        /// Fills the remaining grid width and is never given values.
        /// </summary>
        private DataGridViewTextBoxColumn colBlank;

        public DialogHostIDCollection(string fileSpec, HostIDList hostIDs)
        {
            this.InitializeComponent();
            // Formatting runs only when the prompt has a placeholder, so a prompt without one
            // shows unchanged.
            if (this.labelPrompt.Text.Contains("{0}"))
            {
                this.labelPrompt.Text = string.Format(this.labelPrompt.Text, fileSpec);
            }
            foreach (HostIDInfo info in hostIDs)
            {
                // Cells are looked up by column Name, so renaming a column in InitializeComponent
                // breaks these lookups.
                int index = this.dataGridHostIDs.Rows.Add();
                DataGridViewRow row = this.dataGridHostIDs.Rows[index];
                row.Cells["colName"].Value = info.Name;
                row.Cells["colHostID"].Value = info.HostID;
                row.Cells["colDescription"].Value = info.Description;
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
        /// buttonOK is both AcceptButton and CancelButton with DialogResult.Cancel, so Enter,
        /// Escape and a click all close the dialog with Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(DialogHostIDCollection));
            DataGridViewCellStyle style = new DataGridViewCellStyle();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.labelPrompt = new Label();
            this.dataGridHostIDs = new CustomDataGrid();
            this.colName = new DataGridViewTextBoxColumn();
            this.colHostID = new DataGridViewTextBoxColumn();
            this.colDescription = new DataGridViewTextBoxColumn();
            this.colBlank = new DataGridViewTextBoxColumn();
            this.buttonOK = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize) this.dataGridHostIDs).BeginInit();
            base.SuspendLayout();
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelPrompt, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.dataGridHostIDs, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.buttonOK, 0, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            resources.ApplyResources(this.labelPrompt, "labelPrompt");
            this.labelPrompt.Name = "labelPrompt";
            this.dataGridHostIDs.Columns.AddRange(new DataGridViewColumn[] { this.colName, this.colHostID, this.colDescription, this.colBlank });
            style.Alignment = DataGridViewContentAlignment.MiddleLeft;
            style.BackColor = SystemColors.Window;
            style.Font = new System.Drawing.Font("Arial", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            style.ForeColor = System.Drawing.Color.Black;
            style.SelectionBackColor = SystemColors.Highlight;
            style.SelectionForeColor = SystemColors.HighlightText;
            style.WrapMode = DataGridViewTriState.False;
            this.dataGridHostIDs.DefaultCellStyle = style;
            resources.ApplyResources(this.dataGridHostIDs, "dataGridHostIDs");
            this.dataGridHostIDs.Name = "dataGridHostIDs";
            this.dataGridHostIDs.ReadOnly = true;
            this.dataGridHostIDs.RowHeadersVisible = false;
            this.dataGridHostIDs.StandardTab = true;
            this.colName.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colName, "colName");
            this.colName.Name = "colName";
            this.colName.ReadOnly = true;
            this.colHostID.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colHostID, "colHostID");
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            this.colDescription.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colDescription, "colDescription");
            this.colDescription.Name = "colDescription";
            this.colDescription.ReadOnly = true;
            this.colBlank.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colBlank, "colBlank");
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.BackColor = SystemColors.ButtonFace;
            this.buttonOK.DialogResult = DialogResult.Cancel;
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.UseVisualStyleBackColor = false;
            base.AcceptButton = this.buttonOK;
            resources.ApplyResources(this, "$this");
            base.AutoScaleMode = AutoScaleMode.Font;
            base.CancelButton = this.buttonOK;
            base.Controls.Add(this.tableLayoutPanel1);
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.Name = "DialogHostIDCollection";
            base.ShowInTaskbar = false;
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize) this.dataGridHostIDs).EndInit();
            base.ResumeLayout(false);
        }
    }
}
