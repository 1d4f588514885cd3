/*
 * Wizard step that shows where the host ID file is located and offers a button to go to that
 * location. On activation it calls ClearHistory, asks the handler for the file spec, and formats
 * that spec into a read-only text box. The button passes the request back to the handler.
 */
using System;
using System.Windows.Forms;

using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class PageCreateHostIDFile : PageBaseStepper {
    	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification = "Dispose uses a delegate to base.Dispose()")]
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label label1;
		private GrowableTextBox textBoxLocation;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelOuter;
		private System.Windows.Forms.Button buttonGoToLocation;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;

		public PageCreateHostIDFile(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler) {
			InitializeComponent();
		}

		public override string PageNavigationTitle {
			get {
				return Strings.NavTitleCreateHostIDFile;
			}
		}

		public override PageID GetPageID {
			get {
				return PageID.GetNewActivationStepCreateHostIDFile;
			}
		}

		/// <summary>
		/// ClearHistory runs before the text is filled, on every activation. The file spec is
		/// fetched anew each time rather than kept, so the box shows the handler's current value.
		/// Strings.HostIDLocationText is a format string whose {0} receives the spec.
		/// </summary>
		public override void PageDidBecomeActive() {	// override
			ClearHistory();
			// Capture freshly reported host ids
			textBoxLocation.Text = String.Format(Strings.HostIDLocationText, actionHandler.OnGetHostIDFileSpec());
		}

		/// <summary>
		/// The handler gets only this page and works out the directory itself; the text box is
		/// never read back.
		/// </summary>
		private void buttonGoToLocation_Click(object sender, EventArgs e) {
			actionHandler.OnBrowseHostIDFileDirectory(this);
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageCreateHostIDFile));
			this.label1 = new System.Windows.Forms.Label();
			this.textBoxLocation = new SolviTo.FTAManager.View.GrowableTextBox();
			this.flowLayoutPanelOuter = new System.Windows.Forms.FlowLayoutPanel();
			this.label2 = new System.Windows.Forms.Label();
			this.buttonGoToLocation = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.flowLayoutPanelOuter.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// textBoxLocation
			// 
			resources.ApplyResources(this.textBoxLocation, "textBoxLocation");
			this.textBoxLocation.BackColor = System.Drawing.Color.White;
			this.textBoxLocation.Name = "textBoxLocation";
			this.textBoxLocation.ReadOnly = true;
			this.textBoxLocation.TabStop = false;
			// 
			// flowLayoutPanelOuter
			// 
			this.flowLayoutPanelOuter.Controls.Add(this.label2);
			this.flowLayoutPanelOuter.Controls.Add(this.textBoxLocation);
			this.flowLayoutPanelOuter.Controls.Add(this.label1);
			this.flowLayoutPanelOuter.Controls.Add(this.buttonGoToLocation);
			this.flowLayoutPanelOuter.Controls.Add(this.label3);
			resources.ApplyResources(this.flowLayoutPanelOuter, "flowLayoutPanelOuter");
			this.flowLayoutPanelOuter.Name = "flowLayoutPanelOuter";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// buttonGoToLocation
			// 
			resources.ApplyResources(this.buttonGoToLocation, "buttonGoToLocation");
			this.buttonGoToLocation.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.buttonGoToLocation.Name = "buttonGoToLocation";
			this.buttonGoToLocation.UseVisualStyleBackColor = false;
			this.buttonGoToLocation.Click += new System.EventHandler(this.buttonGoToLocation_Click);
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// PageCreateHostIDFile
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.flowLayoutPanelOuter);
			this.Name = "PageCreateHostIDFile";
			this.flowLayoutPanelOuter.ResumeLayout(false);
			this.flowLayoutPanelOuter.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

	}
	
}
