using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// True when the loaded document has unsaved changes.
	/// </summary>
	[State]
	public class DataAccess_Dirty : StateBoolean
	{
		public DataAccess_Dirty(bool value) : base(value)
		{
		}
	}
}
