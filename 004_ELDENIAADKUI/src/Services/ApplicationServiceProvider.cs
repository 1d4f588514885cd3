using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The application service: the shell's own menu commands, closing the application and the
	/// services overview.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto)]
	public class ApplicationServiceProvider : IDisposable
	{
		private static ApplicationServiceProvider m_instance;

		public ApplicationServiceProvider()
		{
			m_instance = this;
		}

		public static ApplicationServiceProvider Instance
		{
			get { return m_instance; }
		}

		[MenuItemServiceProviderMethod("File/Exit", "E&xit", 10000, null, "Closes the application", Shortcut.AltF4)]
		public void OnExit(object sender, EventArgs e)
		{
			CServiceManager.Instance.Parent.Close();
		}

		[MenuItemServiceProviderMethod("Tools/Services", "&Services...", 1000, null, "Lists the services, starts and stops them", Shortcut.None)]
		public void OnServicesOverview(object sender, EventArgs e)
		{
			CServiceManager.Instance.ShowOverviewDialog();
		}

		public void Dispose()
		{
			m_instance = null;
		}
	}
}
