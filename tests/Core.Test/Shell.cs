using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// Runs the program (Starter.exe) the way its users do, and gives this test process the same
	/// common application data folder, so the registry the program writes is the one read here.
	/// </summary>
	static class Shell
	{
		public static readonly string Bin = Path.GetDirectoryName(typeof(Shell).Assembly.Location);
		public static readonly string Data;

		static Shell()
		{
			Data = Path.Combine(Path.GetTempPath(), "core-test-" + Process.GetCurrentProcess().Id);
			Environment.SetEnvironmentVariable("ADK_COMMON_APPDATA", Data);
			Environment.SetEnvironmentVariable("ADK_APPDATA", Data + "-user");
			// The tests' folders (this one, and the installs and files made under it) go when the tests end.
			AppDomain.CurrentDomain.DomainUnload += (s, e) =>
			{
				foreach (string dir in new[] { Data, Data + "-user" })
					if (Directory.Exists(dir))
						Directory.Delete(dir, true);
			};
		}

		/// <summary>
		/// Copies the program into a folder of its own (so /register scans only its assemblies).
		/// </summary>
		public static string Install()
		{
			string dir = Path.Combine(Data, "app-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			foreach (string f in new[] { "Starter.exe", "Core.dll", "Core.dll.config", "libuser32.so", "libRSsim32.so",
				"System.Resources.Extensions.dll", "System.Memory.dll", "System.Buffers.dll",
				"System.Runtime.CompilerServices.Unsafe.dll", "System.Numerics.Vectors.dll", "ComCtrlsNet.dll", "PopupControl.dll" })
				File.Copy(Path.Combine(Bin, f), Path.Combine(dir, f));
			return dir;
		}

		/// <summary>
		/// Runs Starter.exe of dir with the arguments, data in dataDir; returns the exit code.
		/// </summary>
		public static int Run(string dir, string dataDir, params string[] args)
		{
			ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + Path.Combine(dir, "Starter.exe") + "\" " + string.Join(" ", args));
			psi.UseShellExecute = false;
			psi.WorkingDirectory = dir;
			psi.EnvironmentVariables["ADK_COMMON_APPDATA"] = dataDir;
			psi.EnvironmentVariables["ADK_APPDATA"] = dataDir + "-user";
			psi.EnvironmentVariables["MONO_IOMAP"] = "all";
			using (Process p = Process.Start(psi))
			{
				if (!p.WaitForExit(120000))
				{
					p.Kill();
					throw new TimeoutException("Starter.exe " + string.Join(" ", args));
				}
				return p.ExitCode;
			}
		}

		/// <summary>
		/// When the next modal dialog shows, hands it to act (which closes it).
		/// </summary>
		public static void OnDialog(Action<Form> act)
		{
			Timer t = new Timer();
			t.Interval = 100;
			t.Tick += (s, e) =>
			{
				foreach (Form f in Application.OpenForms)
					if (f.Modal && f.Visible)
					{
						t.Stop();
						t.Dispose();
						act(f);
						return;
					}
			};
			t.Start();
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
}
