/*
 * Fixes the package element's node name to "taskList" and restores that node as soon as it is
 * built.
 */
namespace ELDENIA.ADK.UI.Registration.Elements {
    public class TaskListElement : PackageElement {
        private const string NODE_NAME = "taskList";

        public TaskListElement(Registry oRegistry, string sPackageID)
            : base(oRegistry, sPackageID) {
            m_NodeName = NODE_NAME;
            this.RestoreNode();
        }
    }
}
