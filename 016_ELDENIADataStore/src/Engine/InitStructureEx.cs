/*
 * Carries the cloning context into an object's Initialize call. It records whether the object
 * being built is a clone, the ID of the clone session's root, and the original it mirrors,
 * alongside the root and parent from InitStructure.
 */
namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Init structure of an object built inside a cloning session.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class InitStructureEx : InitStructure
	{
		private bool m_isClone;
		private string m_cloneRootID;
		private object m_original;

		public InitStructureEx(bool isClone, string cloneRootID, object original, IRootObject root, Serializable parent)
			: base(root, parent)
		{
			m_isClone = isClone;
			m_cloneRootID = cloneRootID;
			m_original = original;
		}

		public bool IsClone { get { return m_isClone; } }

		public string CloneRootID { get { return m_cloneRootID; } }

		public object Original { get { return m_original; } }
	}
}
