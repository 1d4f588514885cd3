using System;
using System.Xml.XPath;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The XPath-based concrete implementation of AttributesList.
	/// </summary>
	public class XPathAttributesList : AttributesList
	{
        #region Constructors
        /// <summary>
        /// Creates an attributes list over the given navigator.
        /// </summary>
        internal XPathAttributesList(XPathNavigator navigator) {
            m_Navigator = navigator;
        }
        #endregion

        #region Exposed Properties

        /// <summary>
        /// Gets or sets value of attribute.
        /// </summary>
        /// <value>Attribute value.</value>
        public override string this[string key] {
            get {                
                // A clone is moved onto the attribute so the shared navigator stays on its
                // element.
                XPathNavigator navi = m_Navigator.Clone();
                // Only attributes without a namespace are found; a missing attribute gives null.
                return (navi.MoveToAttribute(key, "")) ? navi.Value : null;
            }
            
            set {
                throw new NotSupportedException("XPath document is read-only!");                
            }
        }			
	    #endregion
 
        #region Exposed Methods

        /// <summary>
        /// Adds an attribute with the specified name and value to one or many registry nodes.
        /// </summary>
        /// <param name="key">Key of attribute.</param>
        /// <param name="value">Value of attribute.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override void AddAttribute(string key, string value) {
            throw new NotSupportedException("XPath document is read-only!");            
        }
        
        /// <summary>
        /// Removes an attribute with the specified name.
        /// </summary>
        /// <param name="key">Key of attribute.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override void RemoveAttribute(string key) {
            throw new NotSupportedException("XPath document is read-only!");
        }

        /// <summary>
        /// Removes all attributes.
        /// </summary>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override void ClearAttributes() {
            throw new NotSupportedException("XPath document is read-only!");
        }        
        #endregion	
        #region Members

        // Current navigation item.
        private XPathNavigator m_Navigator;

        #endregion
    }

}
