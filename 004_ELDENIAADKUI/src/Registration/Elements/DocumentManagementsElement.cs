namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// The documentManagement node of a package.
	/// </summary>
	public class DocumentManagementsElement : PackageElement
	{
		private const string NODE_NAME = "documentManagement";

		public DocumentManagementsElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();
		}
	}
}
