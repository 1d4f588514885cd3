/*
 * Restores a package's options node in the registry by setting the node name before calling the
 * base RestoreNode.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class OptionsElement : PackageElement
    {
        private const string NODE_NAME = "options";

        public OptionsElement(Registry oRegistry, string sPackageID) : base (oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    }
}
