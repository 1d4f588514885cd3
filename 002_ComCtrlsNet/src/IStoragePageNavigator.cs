namespace ComCtrlsNet
{
	/// <summary>
	/// A navigator that saves its page's data when the wizard finishes.
	/// </summary>
	public interface IStoragePageNavigator
	{
		void SavePageData();
	}
}
