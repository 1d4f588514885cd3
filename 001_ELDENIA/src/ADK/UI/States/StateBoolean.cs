namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// A state holding a boolean value.
	/// </summary>
	public class StateBoolean : StateBase
	{
		private bool m_value;

		public StateBoolean(bool value)
		{
			m_value = value;
		}

		public bool Value
		{
			get { return m_value; }
		}

		public override object ObjectValue
		{
			get { return m_value; }
		}
	}
}
