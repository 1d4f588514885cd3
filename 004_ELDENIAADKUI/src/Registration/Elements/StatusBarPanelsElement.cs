/*
 * Descends from the given package's node to its statusBarPanels child, adding it when missing or
 * clearing its attributes when found, so panel elements are placed beneath it.
 */
using System.Xml.Serialization;
using System.Xml.XPath;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class StatusBarPanelsElement : PackageElement
    {
        //constants
        private const string NODE_NAME = "statusBarPanels";
        public StatusBarPanelsElement(Registry oRegistry, string sPackageID)
            : base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    } //end class
}
