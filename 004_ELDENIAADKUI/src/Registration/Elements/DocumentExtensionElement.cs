/*
 * Creates or refreshes a documentExtension registry node for one file extension. The base
 * constructor receives the package, assembly, class and revision. The node name is set before
 * RestoreNode looks up an existing node by extension. Only when RestoreNode returns true are the
 * descriptive attributes written.
 */
using ELDENIA.ADK.Debugger;
using ELDENIA.ADK.Debugger.Xml;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Document Extension node registration class
	/// </summary>
	public class DocumentExtensionElement : DocumentExtensionsElement
	{
		private const string NODE_NAME = "documentExtension";
        
        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "1",
            Justification = "Constructor")]
        #endregion
        public DocumentExtensionElement(Registry oRegistry, string sPackageID, string sAssembly, string sClassName, string sFileExtension, string sDocumentCategory, string sIconID, string sDocumentTypeName, string sDetails, string sRevision) : base(oRegistry, sPackageID, sAssembly, sClassName, sRevision)
		{
            m_NodeName = NODE_NAME;
			// The selector is built from the extension; for example ".txt" gives
			// documentExtension[@fileExtension='.txt'].
			if (RestoreNode("documentExtension[@fileExtension='" + sFileExtension + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("fileExtension", sFileExtension);
				// A null category is stored as an empty string, while the other values are passed
				// as given.
				m_Node.Attributes.AddAttribute("documentCategory", sDocumentCategory != null ? sDocumentCategory : "");
				m_Node.Attributes.AddAttribute("iconID", sIconID);
				m_Node.Attributes.AddAttribute("name", sDocumentTypeName);
				m_Node.Attributes.AddAttribute("details", sDetails);
			}
		}
	}
}
