using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// The object selected in the application (explorers, editors).
	/// </summary>
	[State]
	public class Application_CurrentObject : StateBusinessClass
	{
		private object m_source;

		public Application_CurrentObject(BCBase value) : this(value, null)
		{
		}

		/// <param name="source">The window or control where the object was selected.</param>
		public Application_CurrentObject(BCBase value, object source) : base(value)
		{
			m_source = source;
		}

		/// <summary>
		/// The window or control where the object was selected (null if not known).
		/// </summary>
		public object Source
		{
			get { return m_source; }
		}
	}
}
