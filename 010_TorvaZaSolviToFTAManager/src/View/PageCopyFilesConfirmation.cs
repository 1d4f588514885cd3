/*
 * Shows, as a wizard step, which files were moved into the local activation folder. Each time the
 * page becomes active it reads the folder path and the per-file move results from the action
 * handler. It lists only the files whose result string is null or empty, and it lets the user
 * browse the folder through the handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.XPath;

using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class PageCopyFilesConfirmation : PageBaseStepper {
    	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification = "Dispose uses a delegate to base.Dispose()")]
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOuter;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
		private System.Windows.Forms.Button buttonBrowseActivationDirectory;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label labelActivationDirectory;
		private CustomDataGrid dataGridFiles;
		private System.Windows.Forms.DataGridViewTextBoxColumn colFile;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelUpperButtonsRight;
		private System.Windows.Forms.Button buttonImportHostIDs;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelButtons;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelUpperButtonsLeft;
		private System.Windows.Forms.Button buttonAdd;
		private System.Windows.Forms.Button buttonDelete;

		public PageCopyFilesConfirmation(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler) {
			InitializeComponent();
		}

		public override string PageNavigationTitle {
			get {
				return Strings.NavTitleCopyFilesConfirmation;
			}
		}

		public override PageID GetPageID {
			get {
				return PageID.GetNewActivationCopyFilesConfirmation;
			}
		}

		/// <summary>
		/// Rebuilds the view from the handler every time the page is shown. The grid is cleared
		/// first so that coming back to the page does not append duplicate rows. Example: results
		/// {a.lic: "", b.lic: some error text} give one row, a.lic.
		/// </summary>
		public override void PageDidBecomeActive() {	// override
			labelActivationDirectory.Text = actionHandler.LocalActivationFolder;
			dataGridFiles.Rows.Clear();
			Dictionary<string,string> rgResults = actionHandler.MoveFileResults;
			foreach (string strFile in rgResults.Keys) {
				// A non-empty value is taken as a failure message, so that file is skipped; this
				// page does not show failures anywhere.
				if (string.IsNullOrEmpty(rgResults[strFile])) { // Display only successful file copies
					// Rows.Add() returns the new row's index, which is then used to fill the one
					// colFile cell by column name.
					int idxRow = dataGridFiles.Rows.Add();
					DataGridViewRow row = dataGridFiles.Rows[idxRow];
					row.Cells["colFile"].Value = strFile;
				}
			}
		}

		/// <summary>
		/// Hands this page and the current folder path to the handler; the label is refreshed only
		/// in PageDidBecomeActive, not here.
		/// </summary>
		private void buttonBrowseActivationDirectory_Click(object sender, EventArgs e) {
			actionHandler.OnBrowseDirectory(this, actionHandler.LocalActivationFolder);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if(disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageCopyFilesConfirmation));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonBrowseActivationDirectory = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.labelActivationDirectory = new System.Windows.Forms.Label();
			this.dataGridFiles = new SolviTo.FTAManager.View.CustomDataGrid();
			this.colFile = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.flowLayoutPanelUpperButtonsRight = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonImportHostIDs = new System.Windows.Forms.Button();
			this.tableLayoutPanelButtons = new System.Windows.Forms.TableLayoutPanel();
			this.flowLayoutPanelUpperButtonsLeft = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonAdd = new System.Windows.Forms.Button();
			this.buttonDelete = new System.Windows.Forms.Button();
			this.tableLayoutPanelOuter.SuspendLayout();
			this.tableLayoutPanel1.SuspendLayout();
			this.flowLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridFiles)).BeginInit();
			this.flowLayoutPanelUpperButtonsRight.SuspendLayout();
			this.tableLayoutPanelButtons.SuspendLayout();
			this.flowLayoutPanelUpperButtonsLeft.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanelOuter
			// 
			resources.ApplyResources(this.tableLayoutPanelOuter, "tableLayoutPanelOuter");
			this.tableLayoutPanelOuter.Controls.Add(this.tableLayoutPanel1, 0, 3);
			this.tableLayoutPanelOuter.Controls.Add(this.label3, 0, 0);
			this.tableLayoutPanelOuter.Controls.Add(this.labelActivationDirectory, 0, 1);
			this.tableLayoutPanelOuter.Controls.Add(this.dataGridFiles, 0, 2);
			this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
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
			this.flowLayoutPanel1.Controls.Add(this.buttonBrowseActivationDirectory);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			// 
			// buttonBrowseActivationDirectory
			// 
			resources.ApplyResources(this.buttonBrowseActivationDirectory, "buttonBrowseActivationDirectory");
			this.buttonBrowseActivationDirectory.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonBrowseActivationDirectory.Name = "buttonBrowseActivationDirectory";
			this.buttonBrowseActivationDirectory.UseVisualStyleBackColor = false;
			this.buttonBrowseActivationDirectory.Click += new System.EventHandler(this.buttonBrowseActivationDirectory_Click);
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
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Arial", 9.75F);
			dataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridFiles.DefaultCellStyle = dataGridViewCellStyle3;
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
			// flowLayoutPanelUpperButtonsRight
			// 
			resources.ApplyResources(this.flowLayoutPanelUpperButtonsRight, "flowLayoutPanelUpperButtonsRight");
			this.flowLayoutPanelUpperButtonsRight.Controls.Add(this.buttonImportHostIDs);
			this.flowLayoutPanelUpperButtonsRight.Name = "flowLayoutPanelUpperButtonsRight";
			// 
			// buttonImportHostIDs
			// 
			resources.ApplyResources(this.buttonImportHostIDs, "buttonImportHostIDs");
			this.buttonImportHostIDs.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonImportHostIDs.Name = "buttonImportHostIDs";
			this.buttonImportHostIDs.UseVisualStyleBackColor = false;
			// 
			// tableLayoutPanelButtons
			// 
			resources.ApplyResources(this.tableLayoutPanelButtons, "tableLayoutPanelButtons");
			this.tableLayoutPanelButtons.Controls.Add(this.flowLayoutPanelUpperButtonsLeft, 0, 0);
			this.tableLayoutPanelButtons.Name = "tableLayoutPanelButtons";
			// 
			// flowLayoutPanelUpperButtonsLeft
			// 
			resources.ApplyResources(this.flowLayoutPanelUpperButtonsLeft, "flowLayoutPanelUpperButtonsLeft");
			this.flowLayoutPanelUpperButtonsLeft.Controls.Add(this.buttonAdd);
			this.flowLayoutPanelUpperButtonsLeft.Controls.Add(this.buttonDelete);
			this.flowLayoutPanelUpperButtonsLeft.Name = "flowLayoutPanelUpperButtonsLeft";
			// 
			// buttonAdd
			// 
			resources.ApplyResources(this.buttonAdd, "buttonAdd");
			this.buttonAdd.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonAdd.Name = "buttonAdd";
			this.buttonAdd.UseVisualStyleBackColor = false;
			// 
			// buttonDelete
			// 
			resources.ApplyResources(this.buttonDelete, "buttonDelete");
			this.buttonDelete.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonDelete.Name = "buttonDelete";
			this.buttonDelete.UseVisualStyleBackColor = false;
			// 
			// PageCopyFilesConfirmation
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.tableLayoutPanelOuter);
			this.Controls.Add(this.flowLayoutPanelUpperButtonsRight);
			this.Controls.Add(this.tableLayoutPanelButtons);
			this.Name = "PageCopyFilesConfirmation";
			this.tableLayoutPanelOuter.ResumeLayout(false);
			this.tableLayoutPanelOuter.PerformLayout();
			this.tableLayoutPanel1.ResumeLayout(false);
			this.flowLayoutPanel1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridFiles)).EndInit();
			this.flowLayoutPanelUpperButtonsRight.ResumeLayout(false);
			this.tableLayoutPanelButtons.ResumeLayout(false);
			this.flowLayoutPanelUpperButtonsLeft.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

	}
	
}
