/*
 * Shows one label with support-contact instructions, filling the support phone number from the
 * shared app preferences into the format string. The text is built once, in the constructor, so a
 * later change to the preference shows only on a new instance of the page.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Activation by telephone: how to reach technical support with the gathered information.
    /// </summary>
    public class PageTechSupport : PageBaseStepper
    {
        private Label labelInstructions;

        public PageTechSupport(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleGetNewActStepTechSupport; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationStepTechSupport; }
        }

        private void InitializeComponent()
        {
            this.labelInstructions = new Label();
            this.SuspendLayout();
            this.labelInstructions.Dock = DockStyle.Fill;
            this.labelInstructions.Padding = new Padding(8);
            this.labelInstructions.Text = string.Format(Strings.ContactSupportInstructions, Singleton<AppPreference>.SharedInstance.SupportPhoneNumber);
            this.Controls.Add(this.labelInstructions);
            this.Name = "PageTechSupport";
            this.ResumeLayout(false);
        }
    }
}
