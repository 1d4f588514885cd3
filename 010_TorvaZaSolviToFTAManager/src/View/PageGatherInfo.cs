/*
 * Instruction-only wizard step with an image, with no input controls or handlers. Its constructor
 * lets InitializeComponent load the localized instructions from resources. If that text holds a
 * {0} placeholder, it puts in the tech support step's navigation title, so the instructions name
 * that step exactly as the navigator does.
 */
using System;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class PageGatherInfo : PageBaseStepper
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
    	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification = "Dispose uses a delegate to base.Dispose()")]
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
		private System.Windows.Forms.Label labelImportant;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.Label labelInstructions;
		private System.Windows.Forms.PictureBox pictureBox1;

		public PageGatherInfo(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler) {
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Insert the tech support step title into the translated instructions
			string instructions = labelInstructions.Text;
			// Text without {0} is left untouched and never passes through String.Format. Example:
			// "Then go to {0}." with a title T becomes "Then go to T."
			if (instructions.Contains("{0}")) {
				labelInstructions.Text = String.Format(instructions, Strings.NavTitleGetNewActStepTechSupport);
			}
		}

		public override string PageNavigationTitle {
			get {
				return Strings.NavTitleGetNewActStepGatherInfo;
			}
		}

		public override PageID GetPageID {
			get {
				return PageID.GetNewActivationStepGatherInfo;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageGatherInfo));
			this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.labelImportant = new System.Windows.Forms.Label();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.labelInstructions = new System.Windows.Forms.Label();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.tableLayoutPanel.SuspendLayout();
			this.tableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// tableLayoutPanel
			// 
			resources.ApplyResources(this.tableLayoutPanel, "tableLayoutPanel");
			this.tableLayoutPanel.Controls.Add(this.labelImportant, 0, 0);
			this.tableLayoutPanel.Controls.Add(this.tableLayoutPanel1, 0, 1);
			this.tableLayoutPanel.Name = "tableLayoutPanel";
			// 
			// labelImportant
			// 
			resources.ApplyResources(this.labelImportant, "labelImportant");
			this.labelImportant.Name = "labelImportant";
			// 
			// tableLayoutPanel1
			// 
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.labelInstructions, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.pictureBox1, 1, 0);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			// 
			// labelInstructions
			// 
			resources.ApplyResources(this.labelInstructions, "labelInstructions");
			this.labelInstructions.Name = "labelInstructions";
			// 
			// pictureBox1
			// 
			this.pictureBox1.Image = global::TorvaZa.SolviTo.FTAManager.Properties.Resources.activationcert;
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			// 
			// PageGatherInfo
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.tableLayoutPanel);
			this.Name = "PageGatherInfo";
			this.tableLayoutPanel.ResumeLayout(false);
			this.tableLayoutPanel.PerformLayout();
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
