namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One state of a package under its states node, keyed by the state id. Rule elements restore
	/// their own child under it.
	/// </summary>
	public class StateElement : PackageElement
	{
		private const string NODE_NAME = "states";
		private const string STATE_NODE_NAME = "state";

		/// <summary>
		/// sHasRules is "True" when the state is restored to hold rules; the custom editor pair is
		/// written only when given.
		/// </summary>
		public StateElement(Registry oRegistry, string sPackageID, string sStateID, string sCustomEditorAssembly, string sCustomEditorClass, string sHasRules, string sRevision)
			: base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();

			m_NodeName = STATE_NODE_NAME;
			CRegistryNode oNode = m_Node.SelectSingleNode(STATE_NODE_NAME + "[@id='" + sStateID + "']");
			if (oNode != null && sHasRules != null)
			{
				// A rule keeps the state node and its attributes as they are.
				m_Node = oNode;
				return;
			}
			if (RestoreNode(STATE_NODE_NAME + "[@id='" + sStateID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sStateID);
				if (sCustomEditorAssembly != null)
					m_Node.Attributes.AddAttribute("customEditorAssembly", sCustomEditorAssembly);
				if (sCustomEditorClass != null)
					m_Node.Attributes.AddAttribute("customEditorClass", sCustomEditorClass);
			}
		}
	}
}
