using System;
using System.Diagnostics;
using System.IO;
using System.Net.Sockets;
using System.Threading;
using Microsoft.Win32;

namespace FTAManager.Tests
{
    /// <summary>
    /// What the manager runs against: its own Mono registry folder, the activation helper (007) under
    /// mono-service, the licensing web service stand-in on loopback (reached through the SOAP-trace
    /// preference) and an audit log file.
    /// </summary>
    public sealed class ManagerFixture : IDisposable
    {
        public readonly string Folder;
        public readonly string AuditLog;
        private readonly Process webService;

        public ManagerFixture()
        {
            Folder = Path.Combine(Path.GetTempPath(), "ftamanager-tests-" + Guid.NewGuid().ToString("N"));
            string registry = Path.Combine(Folder, "registry");
            Directory.CreateDirectory(registry);
            string root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."));
            string configuration = Path.GetFileName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar));

            ProcessStartInfo helper = new ProcessStartInfo("mono-service",
                "-l:" + Path.Combine(Folder, "helper.lock") + " FTActivationBoost.exe");
            helper.WorkingDirectory = Path.Combine(root, "007_TorvaZaSolviToFTActivationBoost", "bin", configuration);
            helper.UseShellExecute = false;
            helper.EnvironmentVariables["MONO_REGISTRY_PATH"] = registry;
            helper.EnvironmentVariables["MONO_IOMAP"] = "all";
            Process.Start(helper).WaitForExit();

            ProcessStartInfo ws = new ProcessStartInfo("mono",
                Path.Combine(root, "stubs", "LicensingWebService", "bin", configuration, "LicensingWebServiceStandIn.exe"));
            ws.UseShellExecute = false;
            ws.RedirectStandardOutput = true;
            webService = Process.Start(ws);

            // The helper records its port in the registry; Mono keeps each process's registry keys in
            // memory, so this process touches the registry only after that.
            WaitForHelper(registry);
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
            Environment.SetEnvironmentVariable("MONO_IOMAP", "all");
            AuditLog = Path.Combine(Folder, "audit.log");
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\Fenlevio Software\SolviTo Activation", "UseSoapTrace", 1);
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\WelraRix\SolviTo Diagnostics", "LogFile", AuditLog);
        }

        private static void WaitForHelper(string registry)
        {
            string values = Path.Combine(registry, "LocalMachine", "software", "fenlevio software", "solvito activation", "values.xml");
            for (int i = 0; i < 100; i++)
            {
                System.Text.RegularExpressions.Match port = System.Text.RegularExpressions.Regex.Match(
                    File.Exists(values) ? File.ReadAllText(values) : string.Empty, "name=\"Helper TCP Port\"[^>]*>(\\d+)<");
                if (port.Success)
                {
                    try
                    {
                        using (TcpClient client = new TcpClient())
                        {
                            client.Connect("127.0.0.1", int.Parse(port.Groups[1].Value));
                            return;
                        }
                    }
                    catch (SocketException)
                    {
                    }
                }
                Thread.Sleep(200);
            }
            throw new TimeoutException("the activation helper did not start");
        }

        public void Dispose()
        {
            try
            {
                string pid = File.ReadAllText(Path.Combine(Folder, "helper.lock")).Trim();
                Process.GetProcessById(int.Parse(pid)).Kill();
            }
            catch (Exception)
            {
            }
            try
            {
                if (!webService.HasExited)
                {
                    webService.Kill();
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
