/*
 * Creates or refreshes a serviceProvider registry node keyed by id. After RestoreNode returns
 * true, it writes the startup, assembly and class attributes and an optional debug flag. It then
 * rebuilds the node's dependency children from the given array.
 */
using ELDENIA.ADK.Debugger.Xml;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
    /// Serive provider node registration class
	/// </summary>
	public class ServiceProviderElement : ServiceProvidersElement
	{
		private const string NODE_NAME = "serviceProvider";
		private const string NODE_DEPENDENCY = "dependency";

        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "2",
            Justification = "Constructor")]
        #endregion
        public ServiceProviderElement(Registry oRegistry, string sPackageID, string sID, string sStartup,
											string sAssembly, string sClass, string[] aDependencies, string sRevision, string sIsDebug) : base(oRegistry, sPackageID)
		{
            m_NodeName = NODE_NAME;
			if (RestoreNode("serviceProvider[@id='" + sID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("startup", sStartup);
				m_Node.Attributes.AddAttribute("assembly", sAssembly);
				m_Node.Attributes.AddAttribute("class", sClass);
                // The debug attribute is added only when a value is supplied, so a null sIsDebug
                // leaves it out.
                if (sIsDebug != null)
                {
                    m_Node.Attributes.AddAttribute("debug", sIsDebug);
                }
				// All existing children are removed before the dependencies are re-added, so
				// registering again replaces the list instead of appending duplicates.
				m_Node.RemoveAllChildren();
				if (aDependencies != null)
				{
					CRegistryNode oDependency;
					foreach (string sDependency in aDependencies)
					{
						// Each string becomes its own child node; for example {"A","B"} yields two
						// dependency nodes with values A and B.
						oDependency = m_Node.AddRegistryNode(NODE_DEPENDENCY);
						oDependency.Value = sDependency;
					}
				}
            }
		}
	}    
}
