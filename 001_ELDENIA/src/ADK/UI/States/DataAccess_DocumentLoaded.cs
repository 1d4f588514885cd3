using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// True while a document is loaded.
	/// </summary>
	[State]
	public class DataAccess_DocumentLoaded : StateBoolean
	{
		public DataAccess_DocumentLoaded(bool value) : base(value)
		{
		}
	}
}
