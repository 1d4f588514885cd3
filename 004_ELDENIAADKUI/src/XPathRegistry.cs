using System;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.Collections;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The XPath-based concrete implementation of Registry.
	/// </summary>
	/// <remarks>
	/// <para>
	/// The XPath-based implementation of <see cref="Registry"/> class provides the read-only extremely 
    /// fast-accessed implementation of the application registry.
	/// </para>
	/// </remarks>
	public class XPathRegistry : Registry
	{		
		#region Constructors
        /// <summary>
	    /// Creates a new Registry which references the registry file specified by the registryPath.
        /// </summary>
        /// <param name="registryPath">Full path to registry file.</param>
        /// <param name="format">Format of the registry file.</param>
        public XPathRegistry(string registryPath, RegistryFormat format) {
            Initialize(registryPath, format);
        }				

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Creates a new Registry that contains the Xml data in the supplied IXPathNavigableObject. 
        /// </para>
        /// </remarks>        
        public XPathRegistry(IXPathNavigable dataLayer) {
            Initialize(dataLayer);
        }
        
        /// <summary>
        /// Empty constructor for derived classes.
        /// </summary>
        protected XPathRegistry() {

        }

		/// <summary>
		/// Initializes instance.
		/// </summary>
		/// <param name="registryPath">Full path to registry file.</param>
        /// <param name="format">Format of the registry file.</param>
		/// <exception cref="ArgumentException">The provided registry path or format are incorrect.</exception>
		protected void Initialize(String registryPath, RegistryFormat format) {
			// Null or empty paths are rejected with ArgumentException before any file is opened.
			if (registryPath != null && registryPath != "") {
				try {
					m_regStream.LoadDataLayer(registryPath, format);
                    // The XPathDocument reads the whole stream up front, so closing the stream in
                    // finally does not affect later queries.
                    Initialize(new XPathDocument(m_regStream.DataLayer));                    
                }
				finally {
					this.CloseRegistryStream();
				}
			}
			else
				throw new ArgumentException("Incorrectly specified path to registry file.");
		}

        /// <summary>
        /// Initializes instance.
        /// </summary>
        /// <param name="dataLayer">IXPathNavigableObject object.</param>
        protected void Initialize(IXPathNavigable dataLayer) {
            // One navigator is kept for the life of the registry; the helpers clone its result
            // positions, so queries do not move it.
            this.m_RegistryDocument = dataLayer;
            this.m_regNavigator = dataLayer.CreateNavigator();
        }

        #endregion

        #region Exposed Methods
        /// <summary>
        /// Returns the first node that matches a specified selection string.
        /// </summary>
        /// <param name="XPath">The XPath expression to select.</param>
        /// <returns>The first node that matches a specified selection string.</returns>
        public override CRegistryNode SelectSingleNode(string XPath) {
            // Returns null when nothing matches.
            return XPathHelper.SelectSingleNode(m_regNavigator, XPath);
        }

        /// <summary>
        /// Returns a list of nodes that match a specified selection string.
        /// </summary>
        /// <param name="XPath">The XPath expression to select.</param>
        /// <returns>The list of nodes that match a specified selection string.</returns>
        public override IEnumerable<CRegistryNode> SelectNodes(string XPath) {
            // Deferred: the XPath runs only when the result is enumerated.
            return XPathHelper.SelectNodes(m_regNavigator, XPath);
        }
        #endregion

        #region Properties
        /// <value>
        /// Gets the container holding the registry data.
        /// </value>
        public IXPathNavigable DocumentLayer {
            get {
                return this.m_RegistryDocument;
            }
        }

        public XPathNavigator DocumentNavigator {
            get {
                return this.m_regNavigator;
            }
        }
        /// <value>
        /// Gets the XmlDocument containing registry data.
        /// </value>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        [Obsolete("XPathRegistry doesn't support this property.", true)]
        public override XmlDocument RegistryDocument {
            get {
                // Read-only, because the data is held as an XPathNavigable, not an XmlDocument;
                // marked obsolete as an error so compiled callers fail at build time.
                throw new NotSupportedException("XPathRegistry doesn't support this property.");
            }
        }
        #endregion

        #region Overriden Methods
        /// <summary>
        /// Saves the registry document to disk.
        /// </summary>
        /// <param name="fileName">The file name to save.</param>
        /// <exception cref="NotSupportedException">This object doesn't support this operation.</exception>
        public override void Save(string fileName) {
            // XPath documents are read-only, so saving is not possible.
            throw new NotSupportedException("XPath document cannot be saved!");
        }
        #endregion

        #region Static Methods
        /// <summary>
        /// Selects list of registry nodes matching XPath expression from the physical 
        /// registry file. 
        /// </summary>
        /// <param name="XPath">The XPath expression to select nodes.</param>
        /// <returns>IEnumerable&lt;CRegistryNode&gt; Array of registry nodes.</returns>
        public static IEnumerable<CRegistryNode> SelectNodesFromRegistryFile(String XPath) {            
            // A missing file or any load or query error yields an empty result instead of an
            // exception.
            if (File.Exists(RegistryFile.Path)) {
                try {
                    using (Registry registry = new XPathRegistry(RegistryFile.Path, RegistryFile.Format)) {
                        // SelectNodes is deferred, but the document is already loaded in memory,
                        // so enumerating after the registry is disposed still reads from it.
                        return registry.SelectNodes(XPath);
                    }
                } catch {
                    // return empty collection of nodes
                }
            }
            return new CRegistryNode[] { };            
        }
        #endregion

        #region Members
        private IXPathNavigable m_RegistryDocument;
        private XPathNavigator m_regNavigator;
        #endregion
    }

}
