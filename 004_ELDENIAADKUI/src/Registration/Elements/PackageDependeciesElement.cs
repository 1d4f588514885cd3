/*
 * Descends from the given package's node to its packageDependencies child. m_NodeName is set
 * before RestoreNode so a missing child is created under that name.
 */
using System.Xml.Serialization;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class PackageDependeciesElement : PackageElement
    {
        //constants
        private const string NODE_NAME = "packageDependencies";
        public PackageDependeciesElement(Registry oRegistry, string sPackageID)
            : base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    } //end class
}
