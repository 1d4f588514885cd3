namespace ELDENIA.ADK.UI.RenderClasses
{
	/// <summary>
	/// A tree view whose events the render classes switch off while they rebuild nodes.
	/// </summary>
	public interface IRCTreeViewExtension
	{
		void SuspendEvents();
		void ResumeEvents();
	}
}
