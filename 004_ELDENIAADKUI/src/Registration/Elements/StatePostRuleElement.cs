using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
    /// <para>
	/// Description:
	/// <code>&lt;statePostRule&gt;</code> allows to define the <code>CUMULATIVE_POST_STATE</code> rule for the specified state. 
    /// <example>
	/// Example:
	/// <code>
	///     &lt;statePostRule priority="2000" assembly="D:/test/MyRuleAssembly.dll" 
	///				      class ="ELDENIA.ADK.Trading.MyCumulativePostStateRule"/&gt;
    /// </code>
    /// </example>
    /// Where:
    ///               &lt;statePostRule&gt; - allows to post the state. This node does not have any parent-child relationships.
    /// 
	///               priority - Optional. Specifies the priority this rule is to be applied in relation to the other rules for 
    ///                                    the specified state.
	///               assembly - Required. Name of the assembly that implements this rule.
	///               class - Required. Name of the class that implements this rule.
    /// </para>
	/// </summary>
	public class StatePostRuleElement : StateElement
    {
		private const string NODE_NAME = "statePostRule";

		public StatePostRuleElement(Registry oRegistry, string sPackageID, string sStateID, string sPriority, 
                                    string sAssembly, string sClass, string sRevision):
            base(oRegistry, sPackageID, sStateID, null, null, bool.TrueString, "-99999")
		{
            m_NodeName = NODE_NAME;
			// The node is keyed by priority, so two rules with the same priority for a state
			// resolve to the same node.
			if(RestoreNode("statePostRule[@priority='" + sPriority + "']", sRevision))
            {
                m_Node.Attributes.AddAttribute("priority", sPriority);
            	m_Node.Attributes.AddAttribute("assembly", sAssembly);
            	m_Node.Attributes.AddAttribute("class", sClass);
			}
		}
	}
}
