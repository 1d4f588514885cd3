/*
 * Wizard step page that shows an error message, supplied at construction, in a read-only text box
 * that cannot take the tab stop. Below it sits a prompt built from the previous and next
 * navigation titles. Both texts are filled in only when the page becomes active.
 */
using System.Windows.Forms;
using System.ComponentModel;

using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageRehostEndInternetFail : PageBaseStepper
    {
        /// <summary>
        /// Held until PageDidBecomeActive rather than written into the text box in the constructor.
        /// </summary>
        string errorMessage;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Label label1;
        private GrowableTextBox textBoxErrorMessage;
        private System.Windows.Forms.Label labelNextSteps;

        /// <summary>
        /// A null errorMessage leaves the text box empty, since TextBox.Text treats null as an
        /// empty string.
        /// </summary>
        public PageRehostEndInternetFail(PageBase parentPage, TorvaZa.SolviTo.FTAManager.Presenter.IUserActionHandler actionHandler, string errorMessage)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();
            this.errorMessage = errorMessage;
        }

        public override string PageNavigationTitle
        {
            get
            {
                return Strings.NavTitleRehostEndInternetFail;
            }
        }

        public override PageID GetPageID
        {
            get
            {
                return PageID.RehostEndInternetFail;
            }
        }

        /// <summary>
        /// Runs on every activation, so the prompt uses the neighbouring titles as they are now.
        /// These can differ from construction time if later steps were replaced.
        /// Strings.RehostFailurePrompt receives the previous title as {0} and the next as {1}.
        /// </summary>
        public override void PageDidBecomeActive()
        {
            textBoxErrorMessage.Text = errorMessage;
            labelNextSteps.Text = string.Format(Strings.RehostFailurePrompt, PrevPageNavigationTitle, NextPageNavigationTitle);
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageRehostEndInternetFail));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.textBoxErrorMessage = new GrowableTextBox();
            this.labelNextSteps = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.label1);
            this.flowLayoutPanel1.Controls.Add(this.textBoxErrorMessage);
            this.flowLayoutPanel1.Controls.Add(this.labelNextSteps);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textBoxErrorMessage
            // 
            resources.ApplyResources(this.textBoxErrorMessage, "textBoxErrorMessage");
            this.textBoxErrorMessage.BackColor = System.Drawing.Color.White;
            this.textBoxErrorMessage.Name = "textBoxErrorMessage";
            this.textBoxErrorMessage.ReadOnly = true;
            this.textBoxErrorMessage.TabStop = false;
            // 
            // labelNextSteps
            // 
            resources.ApplyResources(this.labelNextSteps, "labelNextSteps");
            this.labelNextSteps.Name = "labelNextSteps";
            // 
            // PageRehostEndInternetFail
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageRehostEndInternetFail";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
