using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// True while a transaction of several object changes runs; set to false when it ends, so that
	/// views refresh once instead of after every change.
	/// </summary>
	[State]
	public class DataAccess_ObjectModifiedTransaction : StateBoolean
	{
		public DataAccess_ObjectModifiedTransaction(bool value) : base(value)
		{
		}
	}
}
