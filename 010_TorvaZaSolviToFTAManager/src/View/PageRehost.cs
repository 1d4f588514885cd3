/*
 * Step wizard container whose only step at construction is PageRehostStart. Steps after the active
 * one can be replaced through StepControl.SetFutureSteps.
 */
using System.Windows.Forms;
using System.ComponentModel;

using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;


namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageRehost : StepControl
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// The third base argument becomes StepControl's resetText, which the Next button shows on
        /// the last step, where Next wraps back to step 0.
        /// </summary>
        public PageRehost(PageBase parentPage, TorvaZa.SolviTo.FTAManager.Presenter.IUserActionHandler actionHandler)
            : base(parentPage, actionHandler, Strings.NavTitleRehostMoreActivations)
        {
            // Adding the first step also activates it, because AddStep calls
            // ActivateChildAtIndex(0) when steps.Count reaches 1.
            AddStep(new PageRehostStart(this, actionHandler));
            Dock = DockStyle.Fill;
        }

        public override string PageNavigationTitle { get { return Strings.NavTitleRehost; } }
        public override PageID GetPageID { get { return PageID.Rehost; } }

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
            components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }
    }
}
