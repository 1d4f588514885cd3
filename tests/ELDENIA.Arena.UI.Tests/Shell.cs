using System;
using System.Diagnostics;
using System.IO;
using ELDENIA.ADK.UI;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ELDENIA.Arena.UI.Tests
{
	/// <summary>
	/// The shell started once for the tests, in this process, on the registry that the program's /register
	/// writes for the assemblies beside the tests (Core, ApplicationTools and this package).
	/// </summary>
	public class ShellFixture : IDisposable
	{
		public static readonly string Bin = Path.GetDirectoryName(typeof(ShellFixture).Assembly.Location);
		public readonly CServiceManager Manager;
		public readonly ShellForm Form;

		public ShellFixture()
		{
			string data = Path.Combine(Path.GetTempPath(), "arena-ui-test-" + Process.GetCurrentProcess().Id);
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
			Form.Show();
		}

		public void Dispose()
		{
			Manager.Dispose();
		}
	}

	[CollectionDefinition("Shell")]
	public class ShellCollection : ICollectionFixture<ShellFixture>
	{
	}
}
