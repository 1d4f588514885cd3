/*
 * Writes one status bar panel, keyed by its id, under the package's statusBarPanels node that the
 * base constructor has already located.
 */
using System.Xml.Serialization;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class StatusBarPanelElement : StatusBarPanelsElement
    {
        //constants
        private const string NODE_NAME = "statusBarPanel";
        public StatusBarPanelElement(Registry oRegistry, string sPackageID, string sID, string sOrder
            , string sDefaultLabel, string sWidth, string sAutoSize, string sRevision)
            : base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;
            // Attributes are written only when the revision check passes. A stored panel with a
            // higher revision keeps its attributes untouched.
            if (RestoreNode("statusBarPanel[@id='" + sID + "']", sRevision))
            {
                // Id and order are always rewritten here because a restored node has just had its
                // attributes cleared. The remaining attributes are written only when supplied.
                m_Node.Attributes.AddAttribute("id", sID);
                m_Node.Attributes.AddAttribute("order", sOrder);
                if (sDefaultLabel != null)
                    m_Node.Attributes.AddAttribute("defaultLabel", sDefaultLabel);

                if (sWidth != null)
                    m_Node.Attributes.AddAttribute("width", sWidth);

                if (sAutoSize != null)
                    m_Node.Attributes.AddAttribute("autoSize", sAutoSize);
            } //end if
        }
    } //end class
}
