using System.Collections.Generic;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The base of a package's document management ([DocumentExtension], [MenuItemDocumentManagementMethod]):
	/// the menu service makes one of each class and runs its File menu methods; a document that it
	/// opens is loaded in the document port with it as the document's management.
	/// </summary>
	public abstract class DocumentManagementBase
	{
		/// <summary>
		/// Closes the open document, then loads root as the document, for reading and writing.
		/// </summary>
		protected void OpenDocument(BCRootBase root, string fullName, string packageID, DocumentExtensionCategory category)
		{
			CloseDocument();
			CDataAccessServiceProvider.Instance.DocumentPort.Load(root, fullName, packageID, category, EditMode.ReadWrite, this);
		}

		/// <summary>
		/// Closes the editor windows and the document of the document port.
		/// </summary>
		protected void CloseDocument()
		{
			foreach (EditorWindow ew in new List<EditorWindow>(EditorWindowsServiceProvider.Instance.EditorWindows))
				ew.Close();
			CDataAccessServiceProvider.Instance.DocumentPort.Close();
		}
	}
}
