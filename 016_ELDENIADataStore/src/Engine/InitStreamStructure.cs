namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Init structure of an object read from a transfer string or a template.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class InitStreamStructure : InitStructure
	{
		private RenderType m_renderType;
		private bool m_keepIdentifiers;

		public InitStreamStructure(RenderType renderType, bool keepIdentifiers, IRootObject root, Serializable parent)
			: base(root, parent)
		{
			m_renderType = renderType;
			m_keepIdentifiers = keepIdentifiers;
		}

		public RenderType RenderType { get { return m_renderType; } }

		/// <summary>
		/// With false, the IDs in the XML are dropped and the objects get new ones.
		/// </summary>
		public bool KeepIdentifiers { get { return m_keepIdentifiers; } }
	}
}
