namespace ComCtrlsNet
{
	/// <summary>
	/// A navigator that puts its loaded data on the page when the page is shown.
	/// </summary>
	public interface IVisualPageNavigator
	{
		void ShowPageData();
	}
}
