/*
 * First step of the new-activation wizard. Three radio buttons choose how the activation will be
 * obtained, and each choice replaces the stepper's future steps with its own page sequence. The
 * constructor requires the parent page to be a StepControl, because the handlers call
 * SetFutureSteps on it. On Load the first option is checked, which fires its CheckedChanged
 * handler and sets an initial path and description before the user acts.
 */
using System;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;

// Create New Activation

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class PageGetActivationStart : PageBaseStepper
	{
		private StepControl stepper;
    	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification = "Dispose uses a delegate to base.Dispose()")]
		private System.ComponentModel.IContainer components;
		private Label label1;
		private RadioButton radioButtonInternetHere;
		private RadioButton radioButtonInternetNear;
		private RadioButton radioButtonNoInternetIFear;
		private TableLayoutPanel tableLayoutPanel1;
		private Label labelOptionDescription;

		public PageGetActivationStart(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler) {
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// ParentPage is cast once and kept in stepper. A parent of any other type fails during
			// construction with InvalidCastException, rather than later when a button is clicked.
			stepper = ParentPage as StepControl;
			if (stepper == null) {
				throw new InvalidCastException("Parent of PageGetActivationStart must derive from StepControl");
			}
		}

		public override string PageNavigationTitle {
			get {
				return Strings.NavTitleGetNewActStep1;
			}
		}

		public override PageID GetPageID {
			get {
				return PageID.GetNewActivationStep1;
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageGetActivationStart));
			this.label1 = new System.Windows.Forms.Label();
			this.radioButtonInternetHere = new System.Windows.Forms.RadioButton();
			this.radioButtonInternetNear = new System.Windows.Forms.RadioButton();
			this.radioButtonNoInternetIFear = new System.Windows.Forms.RadioButton();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.labelOptionDescription = new System.Windows.Forms.Label();
			this.tableLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// radioButtonInternetHere
			// 
			resources.ApplyResources(this.radioButtonInternetHere, "radioButtonInternetHere");
			this.radioButtonInternetHere.Name = "radioButtonInternetHere";
			this.radioButtonInternetHere.UseVisualStyleBackColor = true;
			this.radioButtonInternetHere.CheckedChanged += new System.EventHandler(this.radioButtonInternetHere_CheckedChanged);
			// 
			// radioButtonInternetNear
			// 
			resources.ApplyResources(this.radioButtonInternetNear, "radioButtonInternetNear");
			this.radioButtonInternetNear.Name = "radioButtonInternetNear";
			this.radioButtonInternetNear.UseVisualStyleBackColor = true;
			this.radioButtonInternetNear.CheckedChanged += new System.EventHandler(this.radioButtonInternetNear_CheckedChanged);
			// 
			// radioButtonNoInternetIFear
			// 
			resources.ApplyResources(this.radioButtonNoInternetIFear, "radioButtonNoInternetIFear");
			this.radioButtonNoInternetIFear.Name = "radioButtonNoInternetIFear";
			this.radioButtonNoInternetIFear.UseVisualStyleBackColor = true;
			this.radioButtonNoInternetIFear.CheckedChanged += new System.EventHandler(this.radioButtonNoInternetIFear_CheckedChanged);
			// 
			// tableLayoutPanel1
			// 
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.radioButtonInternetHere, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.radioButtonNoInternetIFear, 0, 3);
			this.tableLayoutPanel1.Controls.Add(this.radioButtonInternetNear, 0, 2);
			this.tableLayoutPanel1.Controls.Add(this.labelOptionDescription, 0, 4);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			// 
			// labelOptionDescription
			// 
			resources.ApplyResources(this.labelOptionDescription, "labelOptionDescription");
			this.labelOptionDescription.Name = "labelOptionDescription";
			// 
			// PageGetActivationStart
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.tableLayoutPanel1);
			this.Name = "PageGetActivationStart";
			this.Load += new System.EventHandler(this.PageGetActivationStart_Load);
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Checking the first option here raises its CheckedChanged, so the description label and
		/// the future steps are set as soon as the page loads.
		/// </summary>
		private void PageGetActivationStart_Load(object sender, EventArgs e) {
			radioButtonInternetHere.Checked = true;
		}

		/// <summary>
		/// Unchecking a radio button also raises CheckedChanged. The early return stops the
		/// deselected option from overwriting the path that the newly selected one sets.
		/// </summary>
		private void radioButtonInternetHere_CheckedChanged(object sender, EventArgs e) {
			if (!radioButtonInternetHere.Checked) {
				return;
			}
			labelOptionDescription.Text = Strings.GetActivationOptionInternetHere;
			// A new set of pages is built on every selection, each given the stepper as parent and
			// the shared action handler. This path has four pages.
			stepper.SetFutureSteps(new PageBaseStepper[] {
				new PageChooseDestination(stepper, actionHandler),
				new PageEnterActivationInfo(stepper, actionHandler),
				new PageEnterQuantities(stepper, actionHandler),
				new PageShowDownloads(stepper, actionHandler)
			});
		}

		private void radioButtonInternetNear_CheckedChanged(object sender, EventArgs e) {
			if (!radioButtonInternetNear.Checked) {
				return;
			}
			labelOptionDescription.Text = Strings.GetActivationOptionInternetNear;
			// This four-page path ends with PageCreateHostIDFile, whose activation shows where the
			// host ID file is.
			stepper.SetFutureSteps(new PageBaseStepper[] {
                    new PageChooseInternetNearPhase(stepper, actionHandler),
                    new PageGetHostIDFile(stepper, actionHandler), // previously created
                    new PageGetHostIDs(stepper, actionHandler), // update which host ids we're OK with
                    new PageCreateHostIDFile(stepper, actionHandler)
                });
		}


		private void radioButtonNoInternetIFear_CheckedChanged(object sender, EventArgs e) {
			if (!radioButtonNoInternetIFear.Checked) {
				return;
			}
			labelOptionDescription.Text = Strings.GetActivationOptionNoInternet;
			// Three pages for this path. PageGatherInfo's instructions quote the navigation title
			// of the PageTechSupport step listed after it.
			stepper.SetFutureSteps(new PageBaseStepper[] {
                                new PageGatherInfo(stepper, actionHandler),
                                new PageTechSupport(stepper, actionHandler),
                                new PageManualCreate(stepper, actionHandler)
                            });
		}

	}
}
