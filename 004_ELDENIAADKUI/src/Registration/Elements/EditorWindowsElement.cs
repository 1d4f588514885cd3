/*
 * Descends from the given package's node to its editorWindows child, adding it when missing or
 * clearing its attributes when found.
 */
using System.Xml.Serialization;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class EditorWindowsElement : PackageElement
    {
        //constants
        private const string NODE_NAME = "editorWindows";
        public EditorWindowsElement(Registry oRegistry, string sPackageID)
            : base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    } //end class
}
