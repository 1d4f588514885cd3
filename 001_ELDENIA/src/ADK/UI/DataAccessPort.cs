using System;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The data access to one loaded document: its root business object, name, package,
	/// category and edit mode. Loading and closing publish the DataAccess_DocumentOpened,
	/// DataAccess_DocumentLoaded, DataAccess_DocumentEditMode and DataAccess_Dirty states.
	/// </summary>
	public class DataAccessPort
	{
		private BCRootBase m_documentRoot;
		private string m_documentFullName;
		private string m_documentPackageID;
		private EditMode m_documentEditMode = EditMode.None;
		private DocumentExtensionCategory m_documentCategory = DocumentExtensionCategory.Undefined;
		private object m_documentManagement;
		private bool m_isDirty;

		public BCRootBase DocumentRoot
		{
			get { return m_documentRoot; }
		}

		public bool IsLoaded
		{
			get { return m_documentRoot != null; }
		}

		public string DocumentFullName
		{
			get { return m_documentFullName; }
		}

		/// <summary>
		/// The file name of the document without folder and extension.
		/// </summary>
		public string DocumentName
		{
			get { return m_documentFullName == null ? null : System.IO.Path.GetFileNameWithoutExtension(m_documentFullName); }
		}

		public string DocumentPackageID
		{
			get { return m_documentPackageID; }
		}

		public EditMode DocumentEditMode
		{
			get { return m_documentEditMode; }
		}

		public DocumentExtensionCategory DocumentCategory
		{
			get { return m_documentCategory; }
		}

		/// <summary>
		/// The document management of the package that opened the document.
		/// </summary>
		public object DocumentManagement
		{
			get { return m_documentManagement; }
		}

		public bool IsDirty
		{
			get { return m_isDirty; }
		}

		/// <summary>
		/// Makes root the loaded document and tells the application (opened false, then edit mode
		/// InitializeModel, loaded, the given edit mode and opened true).
		/// </summary>
		public virtual void Load(BCRootBase root, string fullName, string packageID, DocumentExtensionCategory category, EditMode editMode, object documentManagement)
		{
			CStateServiceProvider ssp = CStateServiceProvider.Instance;
			ssp.SetState(new DataAccess_DocumentOpened(false));
			m_documentRoot = root;
			m_documentFullName = fullName;
			m_documentPackageID = packageID;
			m_documentCategory = category;
			m_documentManagement = documentManagement;
			m_isDirty = false;
			SetEditMode(EditMode.InitializeModel);
			ssp.SetState(new DataAccess_DocumentLoaded(true));
			SetEditMode(editMode);
			ssp.SetState(new DataAccess_Dirty(false));
			ssp.SetState(new DataAccess_DocumentOpened(true));
		}

		/// <summary>
		/// Closes the loaded document.
		/// </summary>
		public virtual void Close()
		{
			CStateServiceProvider ssp = CStateServiceProvider.Instance;
			m_documentRoot = null;
			m_documentFullName = null;
			m_documentPackageID = null;
			m_documentManagement = null;
			m_isDirty = false;
			SetEditMode(EditMode.None);
			ssp.SetState(new Application_CurrentObject(null));
			ssp.SetState(new DataAccess_DocumentLoaded(false));
			ssp.SetState(new DataAccess_Dirty(false));
			ssp.SetState(new DataAccess_DocumentOpened(false));
		}

		public void SetEditMode(EditMode editMode)
		{
			m_documentEditMode = editMode;
			CStateServiceProvider.Instance.SetState(new DataAccess_DocumentEditMode(editMode));
		}

		/// <summary>
		/// Marks the document as changed.
		/// </summary>
		public void SetDocumentDirty()
		{
			if (!IsLoaded)
				return;
			m_isDirty = true;
			CStateServiceProvider.Instance.SetState(new DataAccess_Dirty(true));
		}
	}
}
