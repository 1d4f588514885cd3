namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One help topic under the help node, keyed by its context type and target id.
	/// </summary>
	public class HelpTopicElement : HelpElement
	{
		private const string NODE_NAME = "helpTopic";

		public HelpTopicElement(HelpTopicContextType contextType, string sTargetID, string sHelpTopic, Registry oRegistry)
			: base(oRegistry, null, null)
		{
			m_NodeName = NODE_NAME;
			RestoreNode(NODE_NAME + "[@context='" + contextType.ToString() + "' and @target='" + sTargetID + "']");
			m_Node.Attributes.AddAttribute("context", contextType.ToString());
			m_Node.Attributes.AddAttribute("target", sTargetID);
			m_Node.Attributes.AddAttribute("topic", sHelpTopic);
		}
	}
}
