/*
 * Base for elements that wrap one node of the registry document, held in m_Node. The constructor
 * starts m_Node at the registry root, and writes a bare root when the document has no registry
 * node. Derived constructors then set m_NodeName and call a RestoreNode overload to step m_Node
 * down to their own child, creating it when absent. The revision overload lets a registration
 * overwrite an existing node only when its revision is not lower. Helpers pick an ordering
 * reference among siblings and read or write a cs checksum attribute.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class RegistryElement
    {
        //constants
        private const string NODE_NAME = "registry";
        /// <summary>
        /// Version written into a registry root that the constructor creates from scratch.
        /// </summary>
        private const string FORMAT_VERSION = "4.50";

        //protected members
        protected CRegistryNode m_Node;
        protected string m_NodeName;
        
        public RegistryElement(Registry oRegistry)
        {                                               
            m_NodeName = NODE_NAME;
            if (oRegistry == null)
            {
                CReports.ReportError(new Exception("Null reference to registry document."));
            }
            m_Node = oRegistry.SelectSingleNode("//registry");
            if (m_Node == null)
            {
                // With no registry node present, the whole document content is replaced by a
                // single empty root carrying the format version.
                oRegistry.RegistryDocument.InnerXml = "<registry version='" + FORMAT_VERSION + "' />";
            }
        }

        public virtual string NodeName
        {
            get 
            { 
                return m_NodeName; 
            }
        }

        public virtual CRegistryNode Node
        {
            get
            {
                return m_Node;
            }
        }

        /// <summary>
        /// NodeName returns m_NodeName, so the derived constructor must assign it before calling
        /// this.
        /// </summary>
        protected virtual void RestoreNode()
        {
            RestoreNode(NodeName);
        }

        protected virtual void RestoreNode(string sXPath)
        {
            CRegistryNode oNode;

            oNode = m_Node.SelectSingleNode(sXPath);
            if (oNode == null)
            {
                // A missing child is created under NodeName rather than the XPath, so the name
                // must match what the XPath selects.
                m_Node = m_Node.AddRegistryNode(NodeName);
            }
            else
            {
                this.m_Node = oNode;
                m_Node.Attributes.ClearAttributes();
            }
        }

        /// <summary>
        /// Returns true when the caller should write its attributes, meaning the node was just
        /// created or the new revision parses to at least the stored one.
        /// </summary>
        protected virtual bool RestoreNode(string sXPath, string sRevision)
        {
            bool bRestored = true;
            CRegistryNode oNode;

            oNode = m_Node.SelectSingleNode(sXPath);
            if (oNode == null)
            {
                m_Node = m_Node.AddRegistryNode(NodeName);
                if (sRevision != null)
                {
                    m_Node.Attributes.AddAttribute("revision", sRevision);
                }
            }
            else
            {
                this.m_Node = oNode;

                //choose the greater revison number
                long oNewRev = RegistrationHelper.ParseRevisionNumber(sRevision);
                long oExistingRev = RegistrationHelper.ParseRevisionNumber(oNode.Attributes["revision"]);

                // For example, if the stored revision is 3 and the new one is 5, the attributes
                // are cleared, 5 is written and true is returned. With a stored 5 and a new 3 the
                // node is left as is and false is returned. Equal revisions also overwrite.
                if (oNewRev >= oExistingRev)
                {
                    //clear the attributes of this node and update them
                    m_Node.Attributes.ClearAttributes();

                    if (sRevision != null)
                    {
                        m_Node.Attributes.AddAttribute("revision", sRevision);
                    }
                }
                else
                {
                    //no update
                    bRestored = false;
                }
            }

            return bRestored;
        }

        /// <summary>
        /// Returns the sibling with the smallest sorting value strictly above attributeValue, or
        /// null when there is none. For example, orders 10, 20, 30 with value 15 give the node
        /// holding 20, and value 30 gives null. On a tie the first one met is kept.
        /// </summary>
        protected virtual CRegistryNode FindReferenceNode(IEnumerable<CRegistryNode> siblings, string sortingAttributeName, int attributeValue)
        {
            CRegistryNode referenceNode = null;

            int currentOrderValue;
            int referenceOrderValue = int.MaxValue;
            if (siblings != null)
            {
                foreach (CRegistryNode currentNode in siblings)
                {
                    currentOrderValue = Convert.ToInt32(currentNode.Attributes[sortingAttributeName]);
                    if (currentOrderValue > attributeValue && currentOrderValue < referenceOrderValue)
                    {
                        //the reference node is the sibling with the smallest order number greater than the given value
                        referenceOrderValue = currentOrderValue;
                        referenceNode = currentNode;
                    }
                }
            }

            return referenceNode;
        }

        /// <summary>
        /// Reads the cs attribute as an int and gives 0 when it is missing, empty or not a number.
        /// The setter adds the attribute or overwrites it.
        /// </summary>
        internal int CheckSum
        {
            get
            {
                int checkSum = 0;

                string strCheckSum = m_Node.Attributes["cs"];

                if (strCheckSum != null && strCheckSum != "")
                {
                    try
                    {
                        checkSum = Convert.ToInt32(strCheckSum);
                    }
                    catch
                    {
                        checkSum = 0;
                    }
                }

                return checkSum;
            }

            set
            {
                if (m_Node.Attributes["cs"] == null)
                {
                    m_Node.Attributes.AddAttribute("cs", value.ToString());
                }
                else
                {
                    m_Node.Attributes["cs"] = value.ToString();
                }
            }
        }
    }
}
