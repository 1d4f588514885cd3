/*
 * Builds a one-step wizard page. The StepControl base gets the get-more-activations title and the
 * single start step, and the page docks to fill its parent. The navigation title and page ID come
 * from the overrides.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
	using TorvaZa.SolviTo.FTAManager.Presenter;

	public class PageGetNewActivation : StepControl
	{
		public PageGetNewActivation(PageBase parentPage, IUserActionHandler actionHandler)
			: base(parentPage, actionHandler, Strings.NavTitleGetMoreActivations)
		{
			this.AddStep(new PageGetActivationStart(this, actionHandler));
			this.Dock = System.Windows.Forms.DockStyle.Fill;
		}

		public override string PageNavigationTitle
		{
			get { return Strings.NavTitleGetNewAct; }
		}

		public override PageID GetPageID
		{
			get { return PageID.GetNewActivations; }
		}
	}
}
