namespace ComCtrlsNet
{
	/// <summary>
	/// What every wizard page navigator does: tell whether its page is skipped, load the page's
	/// data and set the wizard buttons for it.
	/// </summary>
	public interface IWizardPageNavigator
	{
		bool Skip();
		void LoadPageData();
		void HandleNavigation();
	}
}
