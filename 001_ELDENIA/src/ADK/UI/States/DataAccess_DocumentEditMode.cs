using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// The edit mode of the loaded document.
	/// </summary>
	[State]
	public class DataAccess_DocumentEditMode : StateBase
	{
		private EditMode m_value;

		public DataAccess_DocumentEditMode(EditMode value)
		{
			m_value = value;
		}

		public EditMode Value
		{
			get { return m_value; }
		}

		public override object ObjectValue
		{
			get { return m_value; }
		}
	}
}
