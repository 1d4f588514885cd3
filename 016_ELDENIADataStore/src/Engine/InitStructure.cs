namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// What a new store object is attached to: the document root and its parent.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class InitStructure
	{
		private IRootObject m_root;
		private Serializable m_parent;

		public InitStructure(IRootObject root, Serializable parent)
		{
			m_root = root;
			m_parent = parent;
		}

		public IRootObject Root { get { return m_root; } }

		public Serializable Parent { get { return m_parent; } }
	}
}
