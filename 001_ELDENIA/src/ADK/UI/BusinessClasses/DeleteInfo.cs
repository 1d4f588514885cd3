namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// A delete command of the explorer: the objects, and what the business objects report back
	/// (deleted objects, objects to refresh, diagnostics, whether they set the dirty state).
	/// </summary>
	public class DeleteInfo
	{
		private BCExplorerBase m_parent;
		private BCExplorerBase[] m_deleteList;

		public DeleteInfo(bool isComplexChildDeletion, BCExplorerBase parent, BCExplorerBase[] deleteList)
		{
			m_parent = parent;
			m_deleteList = deleteList;
		}

		public BCExplorerBase Parent
		{
			get { return m_parent; }
		}

		public BCExplorerBase[] DeleteList
		{
			get { return m_deleteList; }
		}

		public BCObjectBase[] DeleteNotificationList;
		public BCExplorerBase[] RefreshList;
		public ELDENIA.ADK.UI.Diagnostics.DiagnosticLogItem[] DiagnosticLogItemList;
		public bool DirtyStatusHandled;
	}
}
