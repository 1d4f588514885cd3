using System;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Tells that a boolean condition started (true) or ended (false).
	/// </summary>
	public class BoolStateChangeEventArgs : EventArgs
	{
		private bool m_value;

		public BoolStateChangeEventArgs(bool value)
		{
			m_value = value;
		}

		public bool Value
		{
			get { return m_value; }
		}
	}
}
