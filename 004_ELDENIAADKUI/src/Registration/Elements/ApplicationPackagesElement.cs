/*
 * Moves the element from the registry root to its applicationPackages child, adding that child if
 * missing or clearing its existing attributes.
 */
using System.Xml.Serialization;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class ApplicationPackagesElement : RegistryElement
    {
        //constants
        private const string NODE_NAME = "applicationPackages";

        public ApplicationPackagesElement(Registry oRegistry)
            : base(oRegistry)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    } //end class
}
