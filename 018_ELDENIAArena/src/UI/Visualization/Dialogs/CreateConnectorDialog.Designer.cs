namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    partial class CreateConnectorDialog
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("Segments");
            System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Distances");
            System.Windows.Forms.TreeNode treeNode3 = new System.Windows.Forms.TreeNode("Network Links");
            this.treeView = new System.Windows.Forms.TreeView();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.radioBtRoute = new System.Windows.Forms.RadioButton();
            this.radioBtOther = new System.Windows.Forms.RadioButton();
            this.SuspendLayout();
            // 
            // treeView
            // 
            this.treeView.Location = new System.Drawing.Point(12, 58);
            this.treeView.Name = "treeView";
            treeNode1.Name = "SegmentRoot";
            treeNode1.Text = "Segments";
            treeNode2.Name = "DistanceRoot";
            treeNode2.Text = "Distances";
            treeNode3.Name = "NetworkLinkRoot";
            treeNode3.Text = "Network Links";
            this.treeView.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1,
            treeNode2,
            treeNode3});
            this.treeView.Size = new System.Drawing.Size(323, 169);
            this.treeView.TabIndex = 0;
            this.treeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
            this.treeView.Click += new System.EventHandler(this.treeView_Click);
            // 
            // btnOK
            // 
            this.btnOK.AllowDrop = true;
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(179, 245);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(260, 245);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // radioBtRoute
            // 
            this.radioBtRoute.AutoSize = true;
            this.radioBtRoute.Checked = true;
            this.radioBtRoute.Location = new System.Drawing.Point(12, 12);
            this.radioBtRoute.Name = "radioBtRoute";
            this.radioBtRoute.Size = new System.Drawing.Size(88, 17);
            this.radioBtRoute.TabIndex = 6;
            this.radioBtRoute.TabStop = true;
            this.radioBtRoute.Text = "Create Route";
            this.radioBtRoute.UseVisualStyleBackColor = true;
            this.radioBtRoute.CheckedChanged += new System.EventHandler(this.radioBtRoute_CheckedChanged);
            // 
            // radioBtOther
            // 
            this.radioBtOther.AutoSize = true;
            this.radioBtOther.Location = new System.Drawing.Point(12, 35);
            this.radioBtOther.Name = "radioBtOther";
            this.radioBtOther.Size = new System.Drawing.Size(141, 17);
            this.radioBtOther.TabIndex = 7;
            this.radioBtOther.Text = "Bind to simulation model:";
            this.radioBtOther.UseVisualStyleBackColor = true;
            this.radioBtOther.CheckedChanged += new System.EventHandler(this.radioBtOther_CheckedChanged);
            // 
            // CreateConnectorDialog
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(349, 282);
            this.Controls.Add(this.radioBtOther);
            this.Controls.Add(this.radioBtRoute);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.treeView);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(355, 307);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(355, 307);
            this.Name = "CreateConnectorDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "CreateConnectorDialog";
            this.Load += new System.EventHandler(this.CreateConnectorDialog_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TreeView treeView;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.RadioButton radioBtRoute;
        private System.Windows.Forms.RadioButton radioBtOther;
    }
}
