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
	}
}
