using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;


namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// Borrow page to allow the user to borrow more activations for this device, or to borrow activations 
    /// for another device from this desktop computer.
    /// </summary>
    internal class PageBorrowActivations : StepControl
    {
        /// <summary>
        /// Title shown in page navigation; the base constructor receives a different string for the
        /// step control itself.
        /// </summary>
        public override string PageNavigationTitle
        {
            get
            {
                return Strings.NavTitleBorrowActivations;
            }
        }

        public PageBorrowActivations(PageBase parentPage, IUserActionHandler actionHandler) : base(parentPage, actionHandler, Strings.NavTitleBorrowMoreActivations)
        {
            // Steps are added in the order the wizard walks them: select, then set the term, then
            // show results.
            AddStep(new PageBorrowSelect(this, actionHandler));
            AddStep(new PageBorrowSetTerm(this, actionHandler));
            AddStep(new PageBorrowResults(this, actionHandler));
            // Fill docking lets the page take all of its host's client area.
            this.Dock = DockStyle.Fill;
        }

        public override PageID GetPageID
        {
            get { return PageID.BorrowActivations; }
        }
    }
}
