using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Set when every view should reload its content.
	/// </summary>
	[State]
	public class Application_Refresh : StateBoolean
	{
		public Application_Refresh() : base(true)
		{
		}
	}
}
