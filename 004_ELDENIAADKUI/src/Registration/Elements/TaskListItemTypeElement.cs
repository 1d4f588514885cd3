using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    /// <summary>
    /// The &lt;taskListItemType&gt; node describes a custom task list item type that the application supports.
    /// </summary>
    public class TaskListItemTypeElement : TaskListElement
    {
        private const string NODE_NAME = "taskListItemType";

        public TaskListItemTypeElement(Registry oRegistry, string sPackageID, string sClass, 
                                        string sAssembly, string sRevision):
            base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            // An existing node is looked up by class name; attributes are written only when
            // RestoreNode reports true for this revision.
            if(RestoreNode("taskListItemType[@class='" + sClass + "']", sRevision))
            {
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
                m_Node.Attributes.AddAttribute("class", sClass);
            }
        }
    }
}
