/*
 * Runs the utility end to end through a disposable Wfcu object per test: Write puts a control file
 * in its folder and returns the path, and Run takes switches and returns an exit code compared
 * with ErrorEnum values. Each test then checks the effects: firewall profiles read through
 * FWWrapper, the DCOM registry values through Dcom, and report, log, diagnostics and event log
 * files. Ports are compared as sorted keys that join the port number and the protocol name.
 */
using System;
using System.Collections;
using System.IO;
using System.Security.AccessControl;
using Microsoft.Win32;
using NetFwPublicTypeLib;
using SolviTo.WFCU;
using Xunit;

namespace WFCU.Tests
{
	public class JobTests
	{
		/// <summary>
		/// Smallest useful control file: one TCP port, 7001. After an install run the domain
		/// profile is expected to hold exactly the key "7001NET_FW_IP_PROTOCOL_TCP".
		/// </summary>
		const string Clean = "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><PortExceptionList>" +
			"<PortException id='p' portNumber='7001' portType='TCP'><DisplayName>P</DisplayName></PortException></PortExceptionList></FirewallConfig>";

		/// <summary>
		/// The keys are sorted so the assertions can compare them with a fixed array whatever order
		/// GetOpenPorts returns them in.
		/// </summary>
		static ArrayList Ports(FWWrapper fw)
		{
			ArrayList ports = new ArrayList(fw.GetOpenPorts().Keys);
			ports.Sort();
			return ports;
		}

		[Fact]
		public void StartsWithEachSwitchAndChecksTheSystem()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				string clean = wfcu.Write("clean.wfcu", Clean);
				// -? returns ERR_HELP. -I combined with -G is refused with ERR_OPTIONS.
				Assert.Equal((int)ErrorEnum.ERR_HELP, wfcu.Run("-S", "-?"));
				Assert.Equal((int)ErrorEnum.ERR_OPTIONS, wfcu.Run("-S", "-I", clean, "-G", wfcu.Dir));

				// With the reported OS version set to 5.1.1 the run ends with ERR_OS and leaves no
				// state file behind.
				wfcu.Version = "5.1.1";
				Assert.Equal((int)ErrorEnum.ERR_OS, wfcu.Run("-S", "-I", clean));
				Assert.False(File.Exists(wfcu.StateFile));

				wfcu.Version = null;
				// With the override cleared, -F 1 turns the standard profile's firewall off, while
				// the domain profile receives the file's single port.
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-F", "1", "-I", clean));
				Assert.Equal(FWState.Off, wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD).FirewallState);
				Assert.Equal(new[] { "7001NET_FW_IP_PROTOCOL_TCP" }, Ports(wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN)).ToArray());

				FWWrapper fw = wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD);
				// One program whose file was never created in the folder and one at an existing
				// path. After the -V run only /bin/sh is still authorized.
				fw.AddAuthorizedApp("gone.exe", Path.Combine(wfcu.Dir, "gone.exe"), true, NET_FW_SCOPE_.NET_FW_SCOPE_ALL);
				fw.AddAuthorizedApp("sh", "/bin/sh", true, NET_FW_SCOPE_.NET_FW_SCOPE_ALL);
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-V"));
				Assert.Equal(new[] { "/bin/sh" }, new ArrayList(wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD).GetAuthorizedApps().Keys).ToArray());
			}
		}

		[Fact]
		public void ValidatesAndLocalizesControlFilesAndRejectsAnInvalidOne()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				// Run under a German locale. The verified and localized copy written to the log
				// folder, named after the control file, must carry the German display name and not
				// the English one.
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.RunIn("de_DE.UTF-8", "-S", "-I", Wfcu.Sample("server.wfcu")));
				string localized = File.ReadAllText(Wfcu.LogFile("WFCUResultserver.wfcuVerifiedAndLocalizedControlFile.xml"));
				Assert.Contains("<DisplayName>Mono-Laufzeit</DisplayName>", localized);
				Assert.DoesNotContain("Mono runtime", localized);

				// A program left out for a missing file: its path and the file's name go into the report as text.
				string amp = wfcu.Write("R&D.wfcu", "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><ProcessExceptionList>" +
					"<ProcessException pathName='/opt/R&amp;D/tool' treatAs='absFilePath'/></ProcessExceptionList></FirewallConfig>");
				// The run still succeeds although the program's file is missing.
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-I", amp));

				// The -G folder holds only the invalid sample, so the run ends with ERR_DATA and
				// the output of the last run names that file as not valid.
				Directory.CreateDirectory(Path.Combine(wfcu.Dir, "bad"));
				File.Copy(Wfcu.Sample("invalid.wfcu"), Path.Combine(wfcu.Dir, "bad", "invalid.wfcu"));
				Assert.Equal((int)ErrorEnum.ERR_DATA, wfcu.Run("-S", "-G", Path.Combine(wfcu.Dir, "bad")));
				Assert.Contains("invalid.wfcu is not valid: ", Wfcu.LastRun());
			}
		}

		[Fact]
		public void MergesComparesAndAppliesToTheFirewall()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				// The merge list holds one control file path per line.
				string list = wfcu.Write("list.txt", Wfcu.Sample("server.wfcu") + "\n" + Wfcu.Sample("client.wfcu") + "\n");
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-M", list));

				FWWrapper fw = wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD);
				// After the merge the standard profile holds the ports of both files, the listed
				// program is enabled, ICMP Echo is allowed and Redirect is not.
				Assert.Equal(new[] { "1900NET_FW_IP_PROTOCOL_UDP", "8082NET_FW_IP_PROTOCOL_TCP", "9090NET_FW_IP_PROTOCOL_TCP" }, Ports(fw).ToArray());
				Assert.True(fw.GetAuthorizedApp("/usr/bin/mono").Enabled);
				Assert.True(fw.GetICMPCommandSetting("Echo"));
				Assert.False(fw.GetICMPCommandSetting("Redirect"));

				// A second identical merge has nothing left to do: the output says nothing was
				// changed and lists no opened ports.
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-M", list));
				string run = Wfcu.LastRun();
				Assert.Contains("nothing was changed", run);
				Assert.DoesNotContain("Ports opened", run);
			}
		}

		[Fact]
		public void OpensThePortsOfTheIISSiteBindings()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				// The utility reads SystemDirectory (empty on Mono) + "\\INETSRV\\Config\\applicationHost.config" from its working
				// folder: <folder>/INETSRV/Config/… without MONO_IOMAP, /INETSRV/Config/… under MONO_IOMAP=all.
				string config = new Uri(Path.GetFullPath(Path.Combine(wfcu.Dir,
					Environment.SystemDirectory + "\\INETSRV\\Config\\applicationHost.config"))).LocalPath;
				// The loop walks up from config's folder to the first folder that exists. made
				// ends as the topmost folder that is about to be created, for example
				// <folder>/INETSRV when only <folder> exists. It stays null when the whole path
				// already exists.
				string made = null;
				for (string d = Path.GetDirectoryName(config); !Directory.Exists(d); d = Path.GetDirectoryName(d))
					made = d;
				// An existing config file is read first so it can be written back afterwards.
				string saved = File.Exists(config) ? File.ReadAllText(config) : null;
				Directory.CreateDirectory(Path.GetDirectoryName(config));
				File.Copy(Wfcu.Sample("INETSRV/Config/applicationHost.config"), config, true);
				try
				{
					string iis = wfcu.Write("iis.wfcu", "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><IISWebServiceConfig/></FirewallConfig>");
					Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-I", iis));
					// The bindings in the sample applicationHost.config lead to TCP ports 80 and
					// 8443 on the domain profile.
					Assert.Equal(new[] { "80NET_FW_IP_PROTOCOL_TCP", "8443NET_FW_IP_PROTOCOL_TCP" },
						Ports(wfcu.Firewall(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN)).ToArray());
				}
				finally
				{
					// Undo in order: delete the folders this test created, else restore the old
					// file, else delete the copied file.
					if (made != null)
						Directory.Delete(made, true);
					else if (saved != null)
						File.WriteAllText(config, saved);
					else
						File.Delete(config);
				}
			}
		}

		[Fact]
		public void GrantsAnonymousDCOMAccessAndLaunch()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				// Starting state: only Everyone (WD, S-1-1-0) in both values. With enableAnon the
				// run appends an allow entry for Anonymous (S-1-5-7), with Everyone's mask for
				// access and 0x1B for launch.
				Dcom.Set("O:BAG:BAD:(A;;0x7;;;WD)", "O:BAG:BAD:(A;;0x1F;;;WD)");
				string dcom = wfcu.Write("dcom.wfcu", "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><Limits enableAnon='TRUE'/></FirewallConfig>");
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-I", dcom));
				Assert.Equal("A S-1-1-0 0x7, A S-1-5-7 0x7", Dcom.Get("MachineAccessRestriction"));
				Assert.Equal("A S-1-1-0 0x1F, A S-1-5-7 0x1B", Dcom.Get("MachineLaunchRestriction"));
			}
		}

		[Fact]
		public void WritesReportsTheLogAndDiagnosticsRecords()
		{
			using (Wfcu wfcu = new Wfcu())
			{
				// Lines are counted before the run so the test can tell the run's new records from
				// older ones.
				string diag = WelraRix.SolviTo.Diagnostics.PIA.RNADiagnosticLogMgrClass.LogFilePath;
				int before = File.Exists(diag) ? File.ReadAllLines(diag).Length : 0;
				Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-I", Wfcu.Sample("server.wfcu")));

				// The HTML report lists port exceptions in a table and programs as list items. The
				// text report names the port with its protocol and number.
				string html = File.ReadAllText(Wfcu.LogFile("WFCUResultChanges.html"));
				Assert.Contains("<h2>Port exceptions</h2>", html);
				Assert.Contains("<td>Discovery</td>", html);
				Assert.Contains("<li>C:\\Program Files\\Contoso\\server.exe</li>", html);
				Assert.Contains("Port: Diagnostics log service (TCP 8082)", File.ReadAllText(Wfcu.LogFile("WFCUResultChanges.txt")));
				// The first two log lines are expected to hold the stop message and the return
				// code.
				string[] log = File.ReadAllLines(Wfcu.LogFile("WFCU.log"));
				Assert.EndsWith("WFCU stopped.", log[0]);
				Assert.EndsWith("Return code: ERR_NOERROR (0)", log[1]);

				string[] records = File.ReadAllLines(diag);
				Assert.True(records.Length > before);
				// Records are tab separated. One of them comes from WFCU and names both opened
				// ports.
				Assert.Contains(records, r => r.Contains("\tWFCU\t") && r.Contains("Ports opened: Port 8082 TCP, Port 1900 UDP"));

				// Without a diagnostics log (its folder can't be made), the closing entry goes to the event log.
				using (RegistryKey k = Registry.LocalMachine.CreateSubKey(@"Software\WelraRix\SolviTo Diagnostics"))
				{
					k.SetValue("LogFile", "/proc/none/FTDiag.log");
					// Flush commits the value before the run reads the diagnostics setting.
					k.Flush();
					try
					{
						Assert.Equal((int)ErrorEnum.ERR_NOERROR, wfcu.Run("-S", "-I", Wfcu.Sample("server.wfcu")));
					}
					finally
					{
						// The value is removed even when the run fails, so later runs use the
						// normal diagnostics log again.
						k.DeleteValue("LogFile");
					}
				}
				// The fixture's eventlog/Application folder holds the entry. Its first file must
				// name the utility as source and report a run without errors.
				string entry = File.ReadAllText(Directory.GetFiles(Path.Combine(wfcu.Dir, "eventlog", "Application"))[0]);
				Assert.Contains("Source: Windows Firewall Configuration Utility", entry);
				Assert.Contains("completed without errors", entry);
			}
		}
	}
}
