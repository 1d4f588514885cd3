using System;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// Commands of the application service that the tool windows call and the core's application
	/// service does not hold.
	/// </summary>
	public static class ApplicationServiceProviderExtensions
	{
		/// <summary>
		/// Open: opens the editor of the current object.
		/// </summary>
		public static void Open(this ApplicationServiceProvider applicationService, object sender, EventArgs e)
		{
			StateBusinessClass current = CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject)) as StateBusinessClass;
			if (current != null && !current.IsNone)
				EditorWindowsServiceProvider.Instance.OpenEditor(current.Value);
		}

		/// <summary>
		/// Delete: deletes the current object when it may be deleted, and tells the application.
		/// </summary>
		public static void OnDeleteAction(this ApplicationServiceProvider applicationService, object sender, EventArgs e)
		{
			CStateServiceProvider ssp = CStateServiceProvider.Instance;
			StateBusinessClass current = ssp.GetState(typeof(Application_CurrentObject)) as StateBusinessClass;
			BCExplorerBase bc = current != null ? current.Value as BCExplorerBase : null;
			if (bc == null || !bc.IsDeleteEnabled || !bc.DeleteValidation())
				return;
			DeleteInfo info = new DeleteInfo(false, null, new BCExplorerBase[] { bc });
			if (!bc.Delete(info))
				return;
			if (!info.DirtyStatusHandled)
				CDataAccessServiceProvider.Instance.DocumentPort.SetDocumentDirty();
			ssp.SetState(new Application_CurrentObject(null, sender));
			ssp.SetState(new DataAccess_ObjectModified(bc, ModificationType.Delete));
		}
	}
}
