using System;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The navigation service: the root of the navigation services. It hands a navigation to
	/// the tool windows service, which passes it on to the windows that can show the object (the
	/// explorers select its node).
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "ToolWindowsServiceProvider" })]
	public class NavigationServiceProvider : INavigationService, IDisposable
	{
		private static NavigationServiceProvider m_instance;

		public NavigationServiceProvider()
		{
			m_instance = this;
		}

		public static NavigationServiceProvider Instance
		{
			get { return m_instance; }
		}

		public string ID
		{
			get { return GetType().Name; }
		}

		public INavigationService ParentService
		{
			get { return null; }
		}

		public NavigationServicePriority Priority
		{
			get { return NavigationServicePriority.Highest; }
		}

		/// <summary>
		/// Navigates to the object of navigationInfo; reports the failure when the info's rule is
		/// Error and nothing shows the object.
		/// </summary>
		public bool NavigateObject(NavigationInfo navigationInfo)
		{
			if (navigationInfo == null)
				return false;
			ToolWindowsServiceProvider twsp = ToolWindowsServiceProvider.Instance;
			// A path whose first segment names the editor windows service goes to the editors (then into the editor).
			EditorWindowsServiceProvider ewsp = EditorWindowsServiceProvider.Instance;
			bool done = ewsp != null && navigationInfo.NavigationPath != null && navigationInfo.NavigationPath.NavigationServiceID == ewsp.ID
				? ewsp.NavigateObject(navigationInfo) : twsp != null && twsp.NavigateObject(navigationInfo);
			if (!done && navigationInfo.NavigationFailureRule == NavigationFailureRule.Error)
				CReports.ReportInfo("The object '" + navigationInfo.GetNavigationPathString() + "' cannot be found.",
					System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
			return done;
		}

		/// <summary>
		/// Navigation info to a business object or data object (by its ID).
		/// </summary>
		public NavigationInfo CreateNavigationInfo(object targetObject)
		{
			if (targetObject is BCBase)
				return new NavigationInfo(((BCBase)targetObject).ID, NavigationFailureRule.Error);
			if (targetObject is ELDENIA.DataStore.Engine.IMember)
				return new NavigationInfo(((ELDENIA.DataStore.Engine.IMember)targetObject).ID, NavigationFailureRule.Error);
			return null;
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
