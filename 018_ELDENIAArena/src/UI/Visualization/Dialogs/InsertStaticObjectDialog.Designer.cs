namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    partial class InsertStaticObjectDialog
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
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.labelX = new System.Windows.Forms.Label();
            this.numericUpDownX = new System.Windows.Forms.NumericUpDown();
            this.labelName = new System.Windows.Forms.Label();
            this.numericUpDownY = new System.Windows.Forms.NumericUpDown();
            this.labelY = new System.Windows.Forms.Label();
            this.numericUpDownZ = new System.Windows.Forms.NumericUpDown();
            this.labelZ = new System.Windows.Forms.Label();
            this.labelUnits = new System.Windows.Forms.Label();
            this.comboUnits = new System.Windows.Forms.ComboBox();
            this.txtName = new System.Windows.Forms.TextBox();
            this.btOK = new System.Windows.Forms.Button();
            this.btCancel = new System.Windows.Forms.Button();
            this.lblLoading = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownX)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownY)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownZ)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBox
            // 
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBox.Location = new System.Drawing.Point(23, 12);
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.Size = new System.Drawing.Size(150, 150);
            this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox.TabIndex = 0;
            this.pictureBox.TabStop = false;
            // 
            // labelX
            // 
            this.labelX.Location = new System.Drawing.Point(179, 75);
            this.labelX.Name = "labelX";
            this.labelX.Size = new System.Drawing.Size(67, 17);
            this.labelX.TabIndex = 5;
            this.labelX.Text = "X:";
            this.labelX.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // numericUpDownX
            // 
            this.numericUpDownX.Cursor = System.Windows.Forms.Cursors.Default;
            this.numericUpDownX.DecimalPlaces = 3;
            this.numericUpDownX.Location = new System.Drawing.Point(252, 75);
            this.numericUpDownX.Maximum = new decimal(new int[] {
            1000000000,
            0,
            0,
            0});
            this.numericUpDownX.Name = "numericUpDownX";
            this.numericUpDownX.Size = new System.Drawing.Size(119, 20);
            this.numericUpDownX.TabIndex = 6;
            this.numericUpDownX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericUpDownX.Value = new decimal(new int[] {
            1,
            0,
            0,
            196608});
            // 
            // labelName
            // 
            this.labelName.Location = new System.Drawing.Point(179, 23);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(67, 17);
            this.labelName.TabIndex = 1;
            this.labelName.Text = "Name:";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // numericUpDownY
            // 
            this.numericUpDownY.Cursor = System.Windows.Forms.Cursors.Default;
            this.numericUpDownY.DecimalPlaces = 3;
            this.numericUpDownY.Location = new System.Drawing.Point(252, 101);
            this.numericUpDownY.Maximum = new decimal(new int[] {
            1000000000,
            0,
            0,
            0});
            this.numericUpDownY.Name = "numericUpDownY";
            this.numericUpDownY.Size = new System.Drawing.Size(119, 20);
            this.numericUpDownY.TabIndex = 8;
            this.numericUpDownY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericUpDownY.Value = new decimal(new int[] {
            1,
            0,
            0,
            196608});
            // 
            // labelY
            // 
            this.labelY.Location = new System.Drawing.Point(179, 101);
            this.labelY.Name = "labelY";
            this.labelY.Size = new System.Drawing.Size(67, 17);
            this.labelY.TabIndex = 7;
            this.labelY.Text = "Y:";
            this.labelY.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // numericUpDownZ
            // 
            this.numericUpDownZ.Cursor = System.Windows.Forms.Cursors.Default;
            this.numericUpDownZ.DecimalPlaces = 3;
            this.numericUpDownZ.Location = new System.Drawing.Point(252, 127);
            this.numericUpDownZ.Maximum = new decimal(new int[] {
            1000000000,
            0,
            0,
            0});
            this.numericUpDownZ.Name = "numericUpDownZ";
            this.numericUpDownZ.Size = new System.Drawing.Size(119, 20);
            this.numericUpDownZ.TabIndex = 10;
            this.numericUpDownZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericUpDownZ.Value = new decimal(new int[] {
            1,
            0,
            0,
            196608});
            // 
            // labelZ
            // 
            this.labelZ.Location = new System.Drawing.Point(179, 127);
            this.labelZ.Name = "labelZ";
            this.labelZ.Size = new System.Drawing.Size(67, 17);
            this.labelZ.TabIndex = 9;
            this.labelZ.Text = "Z:";
            this.labelZ.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelUnits
            // 
            this.labelUnits.Location = new System.Drawing.Point(179, 49);
            this.labelUnits.Name = "labelUnits";
            this.labelUnits.Size = new System.Drawing.Size(67, 17);
            this.labelUnits.TabIndex = 3;
            this.labelUnits.Text = "Units:";
            this.labelUnits.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // comboUnits
            // 
            this.comboUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboUnits.FormattingEnabled = true;
            this.comboUnits.ItemHeight = 13;
            this.comboUnits.Location = new System.Drawing.Point(253, 48);
            this.comboUnits.Name = "comboUnits";
            this.comboUnits.Size = new System.Drawing.Size(118, 21);
            this.comboUnits.TabIndex = 2;
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(252, 22);
            this.txtName.Name = "txtName";
            this.txtName.ReadOnly = true;
            this.txtName.Size = new System.Drawing.Size(119, 20);
            this.txtName.TabIndex = 2;
            this.txtName.TabStop = false;
            // 
            // btOK
            // 
            this.btOK.Location = new System.Drawing.Point(240, 189);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(75, 23);
            this.btOK.TabIndex = 11;
            this.btOK.Text = "OK";
            this.btOK.UseVisualStyleBackColor = true;
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Location = new System.Drawing.Point(321, 189);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 12;
            this.btCancel.Text = "Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            // 
            // lblLoading
            // 
            this.lblLoading.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLoading.Location = new System.Drawing.Point(23, 12);
            this.lblLoading.Name = "lblLoading";
            this.lblLoading.Size = new System.Drawing.Size(150, 150);
            this.lblLoading.TabIndex = 13;
            this.lblLoading.Text = "Loading image preview...";
            this.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // InsertStaticObjectDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(408, 224);
            this.Controls.Add(this.lblLoading);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.btOK);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.comboUnits);
            this.Controls.Add(this.labelUnits);
            this.Controls.Add(this.numericUpDownZ);
            this.Controls.Add(this.labelZ);
            this.Controls.Add(this.numericUpDownY);
            this.Controls.Add(this.labelY);
            this.Controls.Add(this.labelName);
            this.Controls.Add(this.numericUpDownX);
            this.Controls.Add(this.labelX);
            this.Controls.Add(this.pictureBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "InsertStaticObjectDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Add Image";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownX)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownY)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownZ)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.PictureBox pictureBox;
        private System.Windows.Forms.Label labelX;
        private System.Windows.Forms.NumericUpDown numericUpDownX;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.NumericUpDown numericUpDownY;
        private System.Windows.Forms.Label labelY;
        private System.Windows.Forms.NumericUpDown numericUpDownZ;
        private System.Windows.Forms.Label labelZ;
        private System.Windows.Forms.Label labelUnits;
        private System.Windows.Forms.ComboBox comboUnits;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Button btOK;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.Label lblLoading;
    }
}
