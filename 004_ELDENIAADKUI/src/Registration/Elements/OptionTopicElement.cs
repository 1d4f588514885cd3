/*
 * Creates or refreshes an optionTopic registry node keyed by its id. The node name is set before
 * RestoreNode, and the id, class and assembly attributes are written only when RestoreNode returns
 * true.
 */
using ELDENIA.ADK.Debugger;
using ELDENIA.ADK.Debugger.Xml;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Option topic node registration class
	/// </summary>
	public class OptionTopicElement : OptionsElement
	{
		private const string NODE_NAME = "optionTopic";

        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "2",
            Justification = "Constructor")]
        #endregion
        public OptionTopicElement(Registry oRegistry, string sPackageID, string sID, string sClass, string sAssembly, string sRevision) : base(oRegistry, sPackageID)
		{
            m_NodeName = NODE_NAME;
			// For example, sID "general" gives the selector optionTopic[@id='general'].
			if (RestoreNode("optionTopic[@id='" + sID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("class", sClass);
				m_Node.Attributes.AddAttribute("assembly", sAssembly);
			}
		}
	}
}
