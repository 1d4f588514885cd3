using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The data access to the integration (solution) level above the documents.
	/// </summary>
	public class IntegrationDataAccessPort : DataAccessPort
	{
		/// <summary>
		/// Builds the root business object again from the root's data, so that the views show
		/// the data's current content.
		/// </summary>
		public void ReloadData()
		{
			if (!IsLoaded)
				return;
			BCRootBase root = CDataAccessServiceProvider.Instance.CreateBusinessClass(DocumentRoot.UnderlyingData) as BCRootBase;
			if (root != null)
				Load(root, DocumentFullName, DocumentPackageID, DocumentCategory, DocumentEditMode, DocumentManagement);
		}
	}
}
