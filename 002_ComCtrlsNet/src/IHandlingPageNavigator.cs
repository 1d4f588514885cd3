namespace ComCtrlsNet
{
	/// <summary>
	/// A navigator that handles the wizard's Back, Next and Finish buttons for its page.
	/// </summary>
	public interface IHandlingPageNavigator
	{
		void BackClick();
		void NextClick();
		void FinishClick();
	}
}
