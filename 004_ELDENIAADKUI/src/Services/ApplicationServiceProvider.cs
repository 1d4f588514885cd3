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

		/// <summary>
		/// Delete: runs the Edit/Delete command of the main menu, which the package of the current
		/// object registers.
		/// </summary>
		public void OnDeleteAction(object sender, EventArgs e)
		{
			ShellForm shell = CServiceManager.Instance.Parent as ShellForm;
			if (shell == null)
				return;
			Menu.MenuItemCollection items = shell.MainMenu.MenuItems;
			MenuItem found = null;
			foreach (string id in new string[] { "Edit", "Delete" })
			{
				found = null;
				foreach (MenuItem item in items)
					if (item.Tag is CRegistryNode && ((CRegistryNode)item.Tag).Attributes["id"] == id)
						found = item;
				if (found == null)
					return;
				items = found.MenuItems;
			}
			found.PerformClick();
		}

		public void Dispose()
		{
			m_instance = null;
		}
	}
}
