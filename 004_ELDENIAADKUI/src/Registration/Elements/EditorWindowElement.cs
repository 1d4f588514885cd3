/*
 * Writes an 'editorWindow' registry element: sets the node name, asks RestoreNode for an element
 * matching both id and data class at the given revision, and fills in attributes only when that
 * call returns true.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// EditorWindowElement represents xml element 'EditorWindowElement'
	/// </summary>
	public class EditorWindowElement : EditorWindowsElement
	{
		private const string NODE_NAME			= "editorWindow";

		/// <summary>
		/// Standard ctor that ensures 'EditorWindowElement' element existance and reads input data.
		/// </summary>
		public EditorWindowElement(Registry oRegistry, string sPackageID,
			string sID, string sClass, string sAssembly, string sDataClass, string sEnableState,
			string sDefault, string sShared, string sDefaultRestrictions, string sRevision) : base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;

			// The match needs both id and dataClass, so one id used with two data classes gives
			// two separate elements.
			if (RestoreNode("editorWindow[@id='" + sID + "' and ./@dataClass='" + sDataClass + "']", sRevision))
			{
				//Creating unique id
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("assembly", sAssembly);
				m_Node.Attributes.AddAttribute("class", sClass);
				m_Node.Attributes.AddAttribute("dataClass", sDataClass);
				m_Node.Attributes.AddAttribute("default", sDefault);
				m_Node.Attributes.AddAttribute("shared", sShared);
				// A null value leaves this attribute out rather than writing it empty; the same
				// holds for enableState below.
				if(sDefaultRestrictions != null)
				{
					m_Node.Attributes.AddAttribute("modeRestrictionsOfDefaultAssoc", sDefaultRestrictions);
				}
				if(sEnableState != null)
				{
					m_Node.Attributes.AddAttribute("enableState", sEnableState);
				}
			}
		}
	}	// class EditorWindowElement
}
