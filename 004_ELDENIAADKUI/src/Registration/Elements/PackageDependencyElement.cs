/*
 * Registry element recording that a package depends on another package at a given version.
 */
using ELDENIA.ADK;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Package dependency node class
	/// </summary>
	public class PackageDependencyElement : PackageDependeciesElement
	{
        private const string NODE_NAME = "dependency";
        
        public PackageDependencyElement( Registry oRegistry,  string sPackageID, string sID, string sVersion) : 
			base (oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			// The XPath predicate matches id and version together, not id alone.
			RestoreNode(NODE_NAME + "[@id='" + sID + "' and ./@version='" + sVersion + "']");
			// Unlike the macro command element, these attributes are added whatever RestoreNode
			// does.
			m_Node.Attributes.AddAttribute("id", sID);
			m_Node.Attributes.AddAttribute("version", sVersion);	
		}
	}
}
