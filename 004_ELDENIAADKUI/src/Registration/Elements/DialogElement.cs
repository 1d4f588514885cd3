/*
 * Restores the dialog child of a package's dialogs node by its id, and only when that restore with
 * the revision returns true writes the dialog's id, type, assembly, class, icon and order
 * attributes.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One dialog of a package under its dialogs node, keyed by the dialog id.
	/// </summary>
	public class DialogElement : DialogsElement
	{
		private const string NODE_NAME = "dialog";

		public DialogElement(Registry oRegistry, string sPackageID, string sID, string sType, string sAssembly, string sClass, string sIconID, string sOrder, string sRevision)
			: base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			if (RestoreNode(NODE_NAME + "[@id='" + sID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("type", sType);
				m_Node.Attributes.AddAttribute("assembly", sAssembly);
				m_Node.Attributes.AddAttribute("class", sClass);
				// Only the icon id is left out when it is null.
				if (sIconID != null)
					m_Node.Attributes.AddAttribute("iconID", sIconID);
				m_Node.Attributes.AddAttribute("order", sOrder);
			}
		}
	}
}
