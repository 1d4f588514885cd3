namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// An insert command of the explorer: the parent, the kind of object asked for (the menu
	/// item's action parameter), and what the business objects report back (the inserted data
	/// objects, the node to select, diagnostics).
	/// </summary>
	public class InsertInfo
	{
		private BCExplorerBase m_parent;
		private string m_name;
		private object m_actionParameter;

		public InsertInfo(BCExplorerBase parent, string name, object actionParameter)
		{
			m_parent = parent;
			m_name = name;
			m_actionParameter = actionParameter;
		}

		public BCExplorerBase Parent
		{
			get { return m_parent; }
		}

		public string Name
		{
			get { return m_name; }
		}

		public object ActionParameter
		{
			get { return m_actionParameter; }
		}

		/// <summary>
		/// The data class asked for: the action parameter of the insert command.
		/// </summary>
		public string DataClass
		{
			get { return m_actionParameter as string; }
		}

		public object[] InsertedList;
		public string SelectNodeID;
		public ELDENIA.ADK.UI.Diagnostics.DiagnosticLogItem[] DiagnosticLogItemList;
	}
}
