using System;
using System.Diagnostics;
using System.IO;
using System.Net.Sockets;
using System.Threading;
using Microsoft.Win32;

namespace FTAManager.Tests
{
    /// <summary>
    /// What the manager runs against: its own Mono registry folder, the activation helper (007) started
    /// as a service (net start: the stand-in runs it under mono-service), the licensing web service
    /// stand-in on loopback (reached through the SOAP-trace preference) and an audit log file.
    /// </summary>
    public sealed class ManagerFixture : IDisposable
    {
        public readonly string Folder;
        public readonly string AuditLog;
        private readonly string registry;
        private readonly Process webService;

        public ManagerFixture()
        {
            Folder = Path.Combine(Path.GetTempPath(), "ftamanager-tests-" + Guid.NewGuid().ToString("N"));
            registry = Path.Combine(Folder, "registry");
            Directory.CreateDirectory(registry);
            string root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."));
            string configuration = Path.GetFileName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar));

            Net("start");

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

        /// <summary>
        /// Starts or stops the helper service through the net.exe stand-in beside the tests.
        /// </summary>
        public void Net(string command)
        {
            ProcessStartInfo net = new ProcessStartInfo("mono", "net.exe " + command + " \"SolviTo Activation Helper\"");
            net.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory;
            net.UseShellExecute = false;
            net.EnvironmentVariables["MONO_REGISTRY_PATH"] = registry;
            net.EnvironmentVariables["MONO_IOMAP"] = "all";
            Process.Start(net).WaitForExit();
        }

        /// <summary>
        /// The helper's process id, from the lock file that mono-service keeps for net.exe; 0 when stopped.
        /// </summary>
        public int HelperProcessId
        {
            get
            {
                string lockFile = Path.Combine(registry, "FTActivationBoost.lock");
                int pid;
                return File.Exists(lockFile) && int.TryParse(File.ReadAllText(lockFile).Trim(), out pid) ? pid : 0;
            }
        }

        public void Dispose()
        {
            Net("stop");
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
