using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Services;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The shell started once for the tests, in this process the way Executor starts it in its
	/// domain (execution driver, service manager, manager driver), on the registry that the
	/// program's /register writes for the assemblies beside the tests (Core, ApplicationTools and
	/// this assembly, which joins the Application package).
	/// </summary>
	public class ShellFixture : IDisposable
	{
		public static readonly string Bin = Path.GetDirectoryName(typeof(ShellFixture).Assembly.Location);
		public readonly CServiceManager Manager;
		public readonly ShellForm Form;
		private readonly string data;

		public ShellFixture()
		{
			data = Path.Combine(Path.GetTempPath(), "apptools-test-" + Process.GetCurrentProcess().Id);
			Environment.SetEnvironmentVariable("ADK_COMMON_APPDATA", data);
			Environment.SetEnvironmentVariable("ADK_APPDATA", data + "-user");
			ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + Path.Combine(Bin, "Starter.exe") + "\" /register /silent");
			psi.UseShellExecute = false;
			psi.WorkingDirectory = Bin;
			psi.EnvironmentVariables["MONO_IOMAP"] = "all";
			using (Process p = Process.Start(psi))
			{
				if (!p.WaitForExit(120000))
					p.Kill();
				Assert.Equal(0, p.ExitCode);
			}
			Manager = CServiceManager.InitializeSingleton(new ExecutionDriver());
			Form = (ShellForm)Manager.Parent;
		}

		public void Dispose()
		{
			Manager.Dispose();
			Directory.Delete(data, true);
			Directory.Delete(data + "-user", true);
		}

		/// <summary>
		/// The item of the View menu with that text (mnemonics left out).
		/// </summary>
		public MenuItem ViewItem(string text)
		{
			foreach (MenuItem menu in Form.MainMenu.MenuItems)
				if (menu.Text.Replace("&", "") == "View")
					foreach (MenuItem item in menu.MenuItems)
						if (item.Text.Replace("&", "") == text)
							return item;
			return null;
		}

		/// <summary>
		/// The tabs of the tool window area.
		/// </summary>
		public TabControl Tabs
		{
			get { return (TabControl)Form.ToolWindowArea.Controls[0]; }
		}

		public static T Find<T>(Control parent) where T : Control
		{
			foreach (Control c in parent.Controls)
			{
				if (c is T)
					return (T)c;
				T found = Find<T>(c);
				if (found != null)
					return found;
			}
			return null;
		}
	}

	[CollectionDefinition("Shell")]
	public class ShellCollection : ICollectionFixture<ShellFixture>
	{
	}
}
