using System;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The application's manager driver: creates the shell's main window, hands it to the service
	/// manager as the parent form, loads and initializes the services of every registered package
	/// (the Application package first), then runs the command line commands that need services.
	/// </summary>
	[ManagerDriver(0)]
	public class ShellManagerDriver : IManagerDriver
	{
		public event EventHandler DriverStop;

		public void ReceiveManagerInfo(CServiceManager.ManagerInfo info)
		{
			info.ParentForm = new ShellForm();

			CServiceManager manager = CServiceManager.Instance;
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)manager.Services[typeof(CRegistryServiceProvider)];
			manager.LoadPackageServices(CServiceManager.DefaultPackage);
			foreach (CRegistryNode node in rsp.SelectNodes("//applicationPackages/package[@id!='" + CServiceManager.DefaultPackage + "']"))
				manager.LoadPackageServices(node.Attributes["id"]);
			// Initializes the package services of all loaded packages at once.
			manager.InitializePackageServices(null);

			ApplicationCommands.Instance.ExecuteServiceCommands();
		}

		public void Dispose()
		{
			if (DriverStop != null)
				DriverStop(this, EventArgs.Empty);
		}
	}
}
