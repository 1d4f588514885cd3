/*
 * Opens the rehost wizard by letting the user pick one of three connection types with radio
 * buttons. Each selection stores its ConnectionType in the action handler, shows a description,
 * and replaces the following wizard steps with a new set of pages for that path. Loading the page
 * ticks the this-computer option, which runs its handler and sets the default path. Showing the
 * page resets the handler's rehost state first.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using TorvaZa.SolviTo.FTAManager.Presenter;
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    public class PageRehostStart : PageBaseStepper
    {
        private StepControl stepper;
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private RadioButton radioButtonInternetHere;
        private RadioButton radioButtonNoInternetIFear;
        private RadioButton radioButtonInternetNear;
        private Label labelOptionDescription;

        /// <summary>
        /// Throws InvalidCastException unless the parent page is a StepControl, since every option
        /// handler replaces the future steps through it.
        /// </summary>
        public PageRehostStart(PageBase parentPage, IUserActionHandler actionHandler) : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
            this.stepper = base.ParentPage as StepControl;
            if (this.stepper == null)
            {
                throw new InvalidCastException("Parent of PageRehostStart must derive from StepControl");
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

        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(PageRehostStart));
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label1 = new Label();
            this.radioButtonInternetHere = new RadioButton();
            this.radioButtonNoInternetIFear = new RadioButton();
            this.radioButtonInternetNear = new RadioButton();
            this.labelOptionDescription = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            base.SuspendLayout();
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.White;
            manager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonInternetHere, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonNoInternetIFear, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonInternetNear, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelOptionDescription, 0, 4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            manager.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            manager.ApplyResources(this.radioButtonInternetHere, "radioButtonInternetHere");
            this.radioButtonInternetHere.Name = "radioButtonInternetHere";
            this.radioButtonInternetHere.UseVisualStyleBackColor = true;
            this.radioButtonInternetHere.CheckedChanged += new EventHandler(this.radioButtonInternetHere_CheckedChanged);
            manager.ApplyResources(this.radioButtonNoInternetIFear, "radioButtonNoInternetIFear");
            this.radioButtonNoInternetIFear.Name = "radioButtonNoInternetIFear";
            this.radioButtonNoInternetIFear.UseVisualStyleBackColor = true;
            this.radioButtonNoInternetIFear.CheckedChanged += new EventHandler(this.radioButtonNoInternetIFear_CheckedChanged);
            manager.ApplyResources(this.radioButtonInternetNear, "radioButtonInternetNear");
            this.radioButtonInternetNear.Name = "radioButtonInternetNear";
            this.radioButtonInternetNear.UseVisualStyleBackColor = true;
            this.radioButtonInternetNear.CheckedChanged += new EventHandler(this.radioButtonInternetNear_CheckedChanged);
            manager.ApplyResources(this.labelOptionDescription, "labelOptionDescription");
            this.labelOptionDescription.Name = "labelOptionDescription";
            manager.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.tableLayoutPanel1);
            base.Name = "PageRehostStart";
            base.Load += new EventHandler(this.PageRehostStart_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Ticking the option here raises CheckedChanged, so the default connection type and steps
        /// are set before the user chooses.
        /// </summary>
        private void PageRehostStart_Load(object sender, EventArgs e)
        {
            this.radioButtonInternetHere.Checked = true;
        }

        public override void PageDidBecomeActive()
        {
            this.actionHandler.OnResetRehost();
        }

        /// <summary>
        /// CheckedChanged also fires on the button being unticked, so each handler only acts when
        /// its own button becomes checked.
        /// </summary>
        private void radioButtonInternetHere_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonInternetHere.Checked)
            {
                this.labelOptionDescription.Text = Strings.RehostOptionInternetHere;
                this.actionHandler.OnSetRehostConnectionType(ConnectionType.InternetOnThisComputer);
                // This-computer path: select activations, then the success page, which the select
                // page may swap for the failure page after the rehost.
                this.stepper.SetFutureSteps(new PageBaseStepper[] { new PageRehostSelectActivations(this.stepper, this.actionHandler), new PageRehostEndInternetSuccess(this.stepper, this.actionHandler) });
            }
        }

        private void radioButtonInternetNear_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonInternetNear.Checked)
            {
                this.labelOptionDescription.Text = Strings.RehostOptionInternetNear;
                this.actionHandler.OnSetRehostConnectionType(ConnectionType.InternetOnAnotherComputer);
                // Other-computer path adds a page to name the transport file before selection, and
                // ends on a page for that mode.
                this.stepper.SetFutureSteps(new PageBaseStepper[] { new PageRehostGetTransportFileName(this.stepper, this.actionHandler), new PageRehostSelectActivations(this.stepper, this.actionHandler), new PageRehostEndOtherInternet(this.stepper, this.actionHandler) });
            }
        }

        private void radioButtonNoInternetIFear_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonNoInternetIFear.Checked)
            {
                this.labelOptionDescription.Text = Strings.RehostOptionNoInternet;
                this.actionHandler.OnSetRehostConnectionType(ConnectionType.NoInternet);
                // New page objects are built on every selection, so going back and choosing again
                // starts those pages fresh.
                this.stepper.SetFutureSteps(new PageBaseStepper[] { new PageRehostSelectActivations(this.stepper, this.actionHandler), new PageRehostEndNoInternet(this.stepper, this.actionHandler) });
            }
        }

        public override string PageNavigationTitle =>
            Strings.NavTitleRehostStart;

        public override PageID GetPageID =>
            PageID.RehostStart;
    }
}
