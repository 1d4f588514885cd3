namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One application mode of a package under its modes node, keyed by the mode id.
	/// </summary>
	public class ModeElement : PackageElement
	{
		private const string NODE_NAME = "modes";
		private const string MODE_NODE_NAME = "mode";

		public ModeElement(Registry oRegistry, string sPackageID, string sID, string sName, string sIsDefault, string sRevision)
			: base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();

			m_NodeName = MODE_NODE_NAME;
			if (RestoreNode(MODE_NODE_NAME + "[@id='" + sID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("name", sName);
				m_Node.Attributes.AddAttribute("isDefault", sIsDefault);
			}
		}
	}
}
