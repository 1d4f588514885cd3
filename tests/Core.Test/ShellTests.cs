using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ELDENIA.ADK.UI.Services;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The shell started in this process the way Executor starts it in its
	/// domain (execution driver, service manager, manager driver), on the registry that the
	/// program's /register wrote for the assemblies beside this test.
	/// </summary>
	public class ShellTests
	{
		[Fact]
		public void StartShowsTheShellWithItsMenusAndServicesAndStopsThemOnExit()
		{
			Assert.Equal(0, Shell.Run(Shell.Bin, Shell.Data, "/register", "/silent"));

			CServiceManager manager = CServiceManager.InitializeSingleton(new ExecutionDriver());
			IServiceWrapper menuService = manager.ServiceWrappers["MenuServiceProvider"];
			List<string> stopped = new List<string>();
			try
			{
				// The main window with menu bar, toolbar, status bar and tool window area.
				ShellForm shell = Assert.IsType<ShellForm>(manager.Parent);
				Assert.NotNull(shell.ToolBar);
				Assert.NotNull(shell.StatusBar);
				Assert.NotNull(shell.ToolWindowArea);
				Assert.Equal("File", shell.MainMenu.MenuItems[0].Text);
				Assert.Equal("Tools", shell.MainMenu.MenuItems[1].Text);
				Assert.True(menuService.IsStarted);
				Assert.True(manager.ServiceWrappers["CRegistryServiceProvider"].IsStarted);
				Assert.Contains("Application", manager.LoadedPackages);

				// The item's expressions decide its state when its menu opens.
				XmlDocument doc = new XmlDocument();
				doc.LoadXml("<menuItem id='x' enableState='!SERVICE.MenuServiceProvider.Started' checkState='COMMAND.debug.Specified' visibilityState='service.MenuServiceProvider.Started OR COMMAND.debug.Specified'/>");
				MenuItem item = new MenuItem("x");
				item.Tag = new XDocRegistryNode(doc.DocumentElement);
				MenuServiceProvider.Instance.UpdateItemState(item);
				Assert.False(item.Enabled);
				Assert.False(item.Checked);
				Assert.True(item.Visible);

				// The status bar shows the text of the item moved to.
				shell.MainMenu.MenuItems[1].MenuItems[0].PerformSelect();
				Assert.Equal("Lists the services, starts and stops them", shell.StatusText);

				// Tools/Services opens the services overview listing every service.
				int listed = -1;
				Shell.OnDialog(f =>
				{
					listed = Shell.Find<ListView>(f).Items.Count;
					f.Close();
				});
				// Listeners hear of the clicked item before its action runs.
				ComCtrlsNet.IMenuItem clicked = null;
				MenuServiceProvider.Instance.MenuItemClicked += i => { clicked = i; Assert.Equal(-1, listed); };
				shell.MainMenu.MenuItems[1].MenuItems[0].PerformClick();
				Assert.Equal(manager.ServiceWrappers.Count, listed);
				Assert.Equal("&Services...", clicked.Text);

				// Unloading the default package returns and keeps its services.
				manager.UnloadPackageServices("Application");
				Assert.True(menuService.IsStarted);
			}
			finally
			{
				foreach (DictionaryEntry entry in manager.ServiceWrappers)
					((IServiceWrapper)entry.Value).ServiceUpdate += (s, e) => stopped.Add(((IServiceWrapper)s).ID);
				manager.Dispose();
			}
			// On exit the services are stopped, each after the services that depend on it.
			Assert.False(menuService.IsStarted);
			Assert.Equal(new[] { "ApplicationServiceProvider", "MenuServiceProvider", "CRegistryServiceProvider" }, stopped.ToArray());
		}
	}
}
