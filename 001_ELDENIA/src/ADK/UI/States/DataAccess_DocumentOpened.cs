using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// False while a document is being opened, true once it is open.
	/// </summary>
	[State]
	public class DataAccess_DocumentOpened : StateBoolean
	{
		public DataAccess_DocumentOpened(bool value) : base(value)
		{
		}
	}
}
