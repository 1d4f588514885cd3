namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// A state holding a string value.
	/// </summary>
	public class StateString : StateBase
	{
		private string m_value;

		public StateString(string value)
		{
			m_value = value;
		}

		public string Value
		{
			get { return m_value; }
		}

		public override object ObjectValue
		{
			get { return m_value; }
		}
	}
}
