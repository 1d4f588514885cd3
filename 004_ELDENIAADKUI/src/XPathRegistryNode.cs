using System;
using System.Collections;
using System.Xml.XPath;
using System.Collections.Generic;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The XPath-based concrete implementation of CRegistryNode.
	/// </summary>
	public class XPathRegistryNode : CRegistryNode
	{
        private XPathNavigator m_Navigator;

        #region Constructors
        /// <summary>
        /// Creates a registry node over the given navigator.
        /// </summary>
        internal XPathRegistryNode(XPathNavigator navigator) {            
            m_Navigator = navigator;
        }
        #endregion

        /// <summary>
        /// Gets XpathNavigation object.
        /// </summary>
        internal XPathNavigator Navigator {
            get {
                return m_Navigator;
            }
        }

        #region Exposed Properties
        /// <summary>
        /// Gets the name of the node.
        /// </summary>
        /// <value>Name of the node.</value>                
        public override string Name {
            get {
                // Null is returned when the node has no navigator.
                return m_Navigator == null ? null : m_Navigator.Name;
            }
        }

        /// <summary>
        /// Gets the parent node of this node.
        /// </summary>
        /// <value>Parent node of this node.</value>
        public override CRegistryNode ParentNode {
            get {
                if (m_Navigator == null)
                    return null;
                // The parent is found on a clone, so this node keeps its own position.
                XPathNavigator navi = m_Navigator.Clone();
                if (navi.MoveToParent())
                    return new XPathRegistryNode(navi);
                return null;
            }
        }

        /// <summary>
        /// Selects the first child XmlNode that matches the XPath expression.
        /// </summary>
        /// <param name="XPath">XPath expression.</param>
        /// <returns>node</returns>
        public override CRegistryNode SelectSingleNode(string XPath) {
            return m_Navigator == null ? null : XPathHelper.SelectSingleNode(m_Navigator, XPath);
        }

        /// <summary>
        /// Selects a list of all XmlNode objects that match the XPath expression.
        /// </summary>
        /// <param name="XPath">XPath expression.</param>
        /// <returns>IEnumerable&lt;CRegistryNode&gt; list of nodes.</returns>
        public override IEnumerable<CRegistryNode> SelectNodes(string XPath) {
            // A null navigator is handled by the helper, which yields nothing.
            return XPathHelper.SelectNodes(m_Navigator, XPath);
        }

        /// <summary>
        /// Gets list of string values for children nodes with ChildNodeName name.
        /// </summary>
        /// <param name="ChildNodeName">Children node name.</param>
        /// <returns>Array of string values for children nodes.</returns>
        public override string[] GetChildrenListValues(String ChildNodeName) {            
            if (m_Navigator == null)
                return null;
            XPathNodeIterator nodes = m_Navigator.Select(ChildNodeName);
            // No match returns null, not an empty array, so callers must check for null.
            if (nodes == null || nodes.Count == 0)                
                return null;
            ArrayList array = new ArrayList();
            while (nodes.MoveNext()) {
                // Value holds the concatenated text of each matched node.
                array.Add(nodes.Current.Value);
            }
            return (String[]) array.ToArray(typeof(String));
        }

        /// <summary>
        /// Gets attributes collection for the node.
        /// </summary>
        /// <returns>AttributesList collection.</returns>
        public override AttributesList Attributes {
            get {                
                if (m_Navigator != null)                    
                    return new XPathAttributesList(m_Navigator);
                else
                    return null;
            }
        }
        #endregion

        #region Exposed Methods
        /// <summary>
        /// Adds a new element node as the last child of this node. 
        /// </summary>
        /// <param name="name">The node name to add.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override CRegistryNode AddRegistryNode(string name) {
            throw new NotSupportedException("XPath document is read-only!");
        }
        
        /// <summary>
        /// Inserts the specified node immediately before the specified reference node.
        /// </summary>
        /// <param name="name">The node name to insert.</param>
        /// <param name="refNode">Reference node. A null reference node means insertion of the node as the last child of this node.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override CRegistryNode InsertBefore(string name, CRegistryNode refNode) {
            throw new NotSupportedException("XPath document is read-only!");
        }
        /// <summary>
        /// Inserts the specified node immediately before the specified reference node.
        /// </summary>
        /// <param name="newNode">The XmlNode to insert.</param>
        /// <param name="refNode">The XmlNode that is the reference node. The newNode is placed before this node.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override CRegistryNode InsertBefore(CRegistryNode newNode, CRegistryNode refNode) {
            throw new NotSupportedException("XPath document is read-only!");
        }

        /// <summary>
        /// Removes a node with the specified name.
        /// </summary>
        /// <param name="name">The name of the node to remove.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override CRegistryNode RemoveRegistryNode(string name) {
            throw new NotSupportedException("XPath document is read-only!");
        }

        /// <summary>
        /// Removes all children of the current node.
        /// </summary>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override void RemoveAllChildren() {
            throw new NotSupportedException("XPath document is read-only!");
        }
        
        /// <summary>
        /// Removes specified child node.
        /// </summary>
        /// <param name="oChildNode">Child node.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override CRegistryNode RemoveRegistryNode(CRegistryNode oChildNode) {
            throw new NotSupportedException("XPath document is read-only!");
        }

        /// <summary>
        /// Gets or sets value text value of the node.
        /// </summary>
        /// <value>
        /// <para>
        /// Text value of the node corresponds <see cref="XPathNavigator.Value"/> property
        /// of the inner <see cref="XPathNavigator"/> object.
        /// </para>
        /// </value>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override string Value {
            get {
                // Unlike the other members, this one has no null check and throws if the navigator
                // is null.
                return m_Navigator.ToString();
            }
            set {
                throw new NotSupportedException("XPath document is read-only!");
            }
        }
        #endregion
	}
}
