using System;
using System.Diagnostics;
using System.IO;
using System.Xml;
using NetFwPublicTypeLib;
using SolviTo.WFCU;

namespace WFCU.Tests
{
	/// <summary>Runs the utility as its users start it (mono WFCU.exe switches) on its own firewall state, folder and event log.</summary>
	public sealed class Wfcu : IDisposable
	{
		public readonly string Dir = Path.Combine(Path.GetTempPath(), "wfcu-" + Guid.NewGuid().ToString("N"));
		public string Version;

		public Wfcu()
		{
			Directory.CreateDirectory(Dir);
		}

		public string StateFile { get { return Path.Combine(Dir, "firewall.xml"); } }

		public static string Sample(string name)
		{
			return Path.Combine(Path.GetDirectoryName(typeof(Wfcu).Assembly.Location), "samples", name);
		}

		public string Write(string name, string content)
		{
			string path = Path.Combine(Dir, name);
			File.WriteAllText(path, content);
			return path;
		}

		public int Run(params string[] args)
		{
			return RunIn(null, args);
		}

		/// <summary>Runs with the given LANG (the utility's culture).</summary>
		public int RunIn(string lang, params string[] args)
		{
			ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + typeof(Director).Assembly.Location + "\" " + string.Join(" ", args));
			psi.UseShellExecute = false;
			psi.WorkingDirectory = Dir;
			psi.EnvironmentVariables["NETFW_STANDIN_STATE"] = StateFile;
			psi.EnvironmentVariables["MONO_EVENTLOG_TYPE"] = "local:" + Path.Combine(Dir, "eventlog");
			if (Version != null)
				psi.EnvironmentVariables["KERNEL32_STANDIN_VERSION"] = Version;
			if (lang != null)
				psi.EnvironmentVariables["LANG"] = lang;
			using (Process p = Process.Start(psi))
			{
				if (!p.WaitForExit(90000))
				{
					p.Kill();
					throw new TimeoutException("WFCU " + psi.Arguments);
				}
				return p.ExitCode;
			}
		}

		/// <summary>The firewall profile as the utility's own wrapper reads it from this run's state.</summary>
		public FWWrapper Firewall(NET_FW_PROFILE_TYPE_ profile)
		{
			Environment.SetEnvironmentVariable("NETFW_STANDIN_STATE", StateFile);
			FWWrapper.GlobalInstance.profileTypeRequested = profile;
			return FWWrapper.GlobalInstance;
		}

		public static string LogFile(string name)
		{
			return WFCUHelpers.GetLogPath() + name;
		}

		/// <summary>The log lines of the last run (the log reads newest first, down to the run's start line).</summary>
		public static string LastRun()
		{
			string log = File.ReadAllText(LogFile("WFCU.log"));
			return log.Substring(0, log.IndexOf("WFCU started on"));
		}

		public void Dispose()
		{
			Directory.Delete(Dir, true);
		}
	}
}
