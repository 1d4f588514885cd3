using System;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Wrapper for the document type element.
	/// </summary>
	public class ForeignExtensionElement : ForeignExtensionsElement
	{
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="oRegistry">The registry to work with.</param>
        /// <param name="sPackageID">Package ID</param>
        /// <param name="sAssembly">Document type assembly</param>
        /// <param name="sClassName">Document type class</param>
        /// <param name="sFileExtension">File extension</param>
        /// <param name="sIconID">Resource ID of the icon</param>
        /// <param name="sDocumentTypeName">Name of the document type</param>
        public ForeignExtensionElement(Registry oRegistry,
			String		sPackageID,
			String		sAssembly,
			String		sClassName,
			String		sFileExtension,
			String		sIconID,
			String		sDocumentTypeName,
			String      sRevision)
			: base(oRegistry, sPackageID, sAssembly, sClassName, sRevision) {
			m_NodeName = NODE_NAME;
			
            // The file extension is the key: attributes are written only when RestoreNode reports
            // true.
            if (RestoreNode("foreignExtension[@fileExtension='" + sFileExtension + "']", sRevision)) {
			    m_Node.Attributes.AddAttribute("fileExtension", sFileExtension);
			    m_Node.Attributes.AddAttribute("iconID", sIconID);
			    m_Node.Attributes.AddAttribute("name", sDocumentTypeName);
            }
		}

		#region Constants
        private const string NODE_NAME = "foreignExtension";
		#endregion
	}
}
