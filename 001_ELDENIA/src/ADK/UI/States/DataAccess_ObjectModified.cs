using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Reports a change of a business object: the object, the kind of change and the property
	/// that changed (if known).
	/// </summary>
	[State]
	public class DataAccess_ObjectModified : StateBase
	{
		private BCBase m_value;
		private ModificationType m_type;
		private string m_changedProperty;

		public DataAccess_ObjectModified(BCBase value) : this(value, ModificationType.Update)
		{
		}

		public DataAccess_ObjectModified(BCBase value, ModificationType type)
		{
			m_value = value;
			m_type = type;
		}

		public BCBase Value
		{
			get { return m_value; }
		}

		public ModificationType Type
		{
			get { return m_type; }
		}

		public string ChangedProperty
		{
			get { return m_changedProperty; }
			set { m_changedProperty = value; }
		}

		public override object ObjectValue
		{
			get { return m_value; }
		}
	}
}
