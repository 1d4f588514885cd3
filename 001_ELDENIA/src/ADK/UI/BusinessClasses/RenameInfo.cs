namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// A rename command of the explorer: the new name, the objects, and what the business
	/// objects report back (the objects to update, diagnostics, whether they set the dirty state).
	/// </summary>
	public class RenameInfo
	{
		private string m_newName;
		private bool m_isComplexChildRename;
		private BCExplorerBase[] m_renameList;

		public RenameInfo(string newName, bool isComplexChildRename, BCExplorerBase[] renameList)
		{
			m_newName = newName;
			m_isComplexChildRename = isComplexChildRename;
			m_renameList = renameList;
		}

		public string NewName
		{
			get { return m_newName; }
		}

		public bool IsComplexChildRename
		{
			get { return m_isComplexChildRename; }
		}

		public BCExplorerBase[] RenameList
		{
			get { return m_renameList; }
		}

		public BCExplorerBase[] UpdateList;
		public ELDENIA.ADK.UI.Diagnostics.DiagnosticLogItem[] DiagnosticLogItemList;
		public bool DirtyStatusHandled;
	}
}
