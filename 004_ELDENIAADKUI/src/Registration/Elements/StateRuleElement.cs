/*
 * Builds a registry element named "stateRule" that is keyed by its priority within a state. The
 * base StateElement receives null for two of its values, "True" and "-99999".
 */
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	public class StateRuleElement : StateElement
	{
		const string NODE_NAME = "stateRule";
		
		public StateRuleElement(Registry oRegistry, string sPackageID, string sStateID, string sPriority, string sAssembly, string sClass, string sRevision) : base(oRegistry, sPackageID, sStateID, null, null, true.ToString(), "-99999")
		{
			this.m_NodeName = NODE_NAME;
            // The priority selects the existing node; only when RestoreNode returns true are
            // priority, assembly and class written to it.
            if (this.RestoreNode("stateRule[@priority='" + sPriority + "']", sRevision))
            {
                m_Node.Attributes.AddAttribute("priority", sPriority);
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
                m_Node.Attributes.AddAttribute("class", sClass);
            }
		}
	}
}
