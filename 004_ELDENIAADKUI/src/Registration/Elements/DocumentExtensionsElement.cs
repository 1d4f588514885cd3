namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// The documentExtensions node under a document manager class.
	/// </summary>
	public class DocumentExtensionsElement : DocumentManagementElement
	{
		private const string NODE_NAME = "documentExtensions";

		public DocumentExtensionsElement(Registry oRegistry, string sPackageID, string sAssembly, string sClassName, string sRevision)
			: base(oRegistry, sPackageID, sAssembly, sClassName, sRevision)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();
		}
	}
}
