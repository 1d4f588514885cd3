//////////////////////////////////////////////////////////////////////////////
// Description       :
//
// Registration elements related to data model (componentframework). These elements are used to register 
// ADK UI objects.

namespace ELDENIA.ADK.UI.Registration.Elements
{
    //
    // The workspaceTemplate node registers a workspace template resource of an assembly
    // below the package resources. The node is identified by the assembly; if it is
    // restored for the given revision its assembly, resourceID and name attributes are set.

    public class WorkspaceTemplateElement : ResourcesElement
    {
        private const string NODE_NAME = "workspaceTemplate";

        /// <summary>
        /// The node is keyed by assembly, so one assembly has at most one workspace template entry
        /// per package.
        /// </summary>
        public WorkspaceTemplateElement(Registry oRegistry, string sPackageID, string sAssembly, string sResource, string sName, string sRevision) : base (oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            // Attributes are written only when RestoreNode returns true for this revision.
            if(RestoreNode("workspaceTemplate[@assembly='" + sAssembly + "']", sRevision))
            {
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
                m_Node.Attributes.AddAttribute("resourceID", sResource);
                m_Node.Attributes.AddAttribute("name", sName);
            }
        }
    }
}
