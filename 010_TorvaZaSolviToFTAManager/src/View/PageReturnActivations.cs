using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// Return Activations page. This displays the locally available activations (ones local to this machine as the
    /// borrower) and provides the ability to return them to the network (either to the lender or to another borrower
    /// on the network.
    /// </summary>
    internal class PageReturnActivations : StepControl
    {
        /// <summary>
        /// Title shown in page navigation, separate from the string passed to the base constructor.
        /// </summary>
        public override string PageNavigationTitle
        {
            get
            {
                return Strings.NavTitleReturnActivations;
            }
        }

        public PageReturnActivations(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler, Strings.NavTitleReturnMoreActivations)
        {
            // Only two steps here: returning has no term to set, so selection leads straight to
            // results.
            AddStep(new PageReturnSelect(this, actionHandler));
            AddStep(new PageReturnResults(this, actionHandler));
            this.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Identifies this page to the page handling as the return-activations page.
        /// </summary>
        public override PageID GetPageID
        {
            get { return PageID.ReturnActivations; }
        }
    }
}
