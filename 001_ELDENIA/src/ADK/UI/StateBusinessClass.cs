using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// A state holding a business object (or none).
	/// </summary>
	public class StateBusinessClass : StateBase
	{
		private BCBase m_value;

		public StateBusinessClass(BCBase value)
		{
			m_value = value;
		}

		public BCBase Value
		{
			get { return m_value; }
		}

		/// <summary>
		/// True when the state holds no object.
		/// </summary>
		public bool IsNone
		{
			get { return m_value == null; }
		}

		public override object ObjectValue
		{
			get { return m_value; }
		}
	}
}
