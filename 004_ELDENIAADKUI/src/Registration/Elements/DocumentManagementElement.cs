namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One document manager class under documentManagement, keyed by class and assembly.
	/// </summary>
	public class DocumentManagementElement : DocumentManagementsElement
	{
		private const string NODE_NAME = "documentManager";

		public DocumentManagementElement(Registry oRegistry, string sPackageID, string sAssembly, string sClassName, string sRevision)
			: this(oRegistry, sPackageID, sAssembly, sClassName, null, sRevision)
		{
		}

		/// <summary>
		/// sIntegratedPackageID names the package whose documents this class integrates.
		/// </summary>
		public DocumentManagementElement(Registry oRegistry, string sPackageID, string sAssembly, string sClassName, string sIntegratedPackageID, string sRevision)
			: base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			if (RestoreNode(NODE_NAME + "[@class='" + sClassName + "' and @assembly='" + sAssembly + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("assembly", sAssembly);
				m_Node.Attributes.AddAttribute("class", sClassName);
				if (sIntegratedPackageID != null)
					m_Node.Attributes.AddAttribute("integratedPackage", sIntegratedPackageID);
			}
		}
	}
}
