/*
 * Starts one log service process per loopback address, each serving its own FTDiag.log from a
 * fresh temp folder on one shared free port, and stops them and removes the folder on Dispose. The
 * two logs' timestamps interleave, so records merged by time alternate between machines.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Microsoft.Win32;

namespace WelraRix.SolviTo.Diagnostics.Reader.Tests
{
	/// <summary>Two machines' log services on loopback (127.0.0.1 and 127.0.0.2), each serving its own FTDiag.log.</summary>
	public sealed class LogServices : IDisposable
	{
		public readonly string Dir = Path.Combine(Path.GetTempPath(), "diagreader-" + Guid.NewGuid().ToString("N"));
		readonly Process[] m_services = new Process[2];

		public LogServices()
		{
			// The last line fills its {0} from the n2.5 parameter, which lets the tests see
			// locale-specific number formatting.
			Write("m1", "2026-12-14T08:00:00Z\t4\t1\tM1\tFTActivation\tops\t1\tService started\t\t\t",
				"2026-12-14T08:02:00Z\t2\t1\tM1\tFTActivation\tops\t2\tLicence server slow\t\t\t",
				"2026-12-14T08:04:00Z\t8\t1\tM1\tFTActivation\tops\t1\tActivated {0} seats\tn2.5\t\t");
			Write("m2", "2026-12-14T08:01:00Z\t4\t1\tM2\tWFCU\tadmin\t1\tWFCU has started\t\t\t",
				"2026-12-14T08:03:00Z\t1\t4\tM2\tWFCU\tadmin\t1\tNo control file\t\t\t");

			// Port 0 lets the system pick a free port, released at once so both services can bind
			// it on their own addresses.
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			int port = ((IPEndPoint)probe.LocalEndpoint).Port;
			probe.Stop();
			// The reader's port setting (in a registry of this run's own, which no other test project shares), and room
			// for the connections Mono's Remoting HTTP client keeps open.
			Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Dir, "registry"));
			Registry.LocalMachine.CreateSubKey(@"Software\WelraRix\SolviTo Diagnostics").SetValue("ReadPort", port.ToString());
			ServicePointManager.DefaultConnectionLimit = 100;

			string exe = Path.Combine(Path.GetDirectoryName(typeof(LogServices).Assembly.Location), "DiagnosticsLogService.exe");
			for (int i = 0; i < 2; i++)
			{
				string address = "127.0.0." + (i + 1);
				m_services[i] = Process.Start(new ProcessStartInfo("mono",
					string.Format("\"{0}\" \"{1}\" {2} {3}", exe, Path.Combine(Dir, "m" + (i + 1), "FTDiag.log"), address, port))
					{ UseShellExecute = false, RedirectStandardOutput = true });
				// Each service must accept connections before the next starts and before any test
				// reads.
				WaitForPort(address, port);
			}
		}

		void Write(string machine, params string[] lines)
		{
			Directory.CreateDirectory(Path.Combine(Dir, machine));
			File.WriteAllLines(Path.Combine(Dir, machine, "FTDiag.log"), lines);
		}

		/// <summary>
		/// Tries a TCP connect up to 200 times, 100 ms apart (about 20 seconds), returning on the
		/// first success and throwing otherwise.
		/// </summary>
		static void WaitForPort(string address, int port)
		{
			for (int i = 0; i < 200; i++)
			{
				try
				{
					using (TcpClient c = new TcpClient())
					{
						c.Connect(IPAddress.Parse(address), port);
						return;
					}
				}
				catch (SocketException)
				{
					System.Threading.Thread.Sleep(100);
				}
			}
			throw new TimeoutException("log service on " + address + " did not start");
		}

		public void Dispose()
		{
			foreach (Process p in m_services)
			{
				if (p != null && !p.HasExited)
					p.Kill();
			}
			// Deleting the folder also removes the registry directory set above.
			Directory.Delete(Dir, true);
		}
	}
}
