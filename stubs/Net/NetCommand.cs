// Stand-in for Windows' net.exe, which the activation manager runs as "net start <service>" and "net stop <service>"
// (006 Model.StartHelperService, RestartHelperService). There is no service control manager here: a service is the
// program that this program's settings name for its display name, run under mono-service. Its lock file (which
// holds the process id) lies beside this machine's registry (MONO_REGISTRY_PATH, else the temporary folder), so
// that "net stop" finds what "net start" started. As Windows' net, it waits until the service runs (its process
// listens on a TCP port) or has stopped, and says so.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace NetCommand
{
    public static class NetCommand
    {
        private const int WaitSeconds = 30;

        [DllImport("libc", SetLastError = true)]
        private static extern int kill(int pid, int signal);

        [DllImport("libc", SetLastError = true)]
        private static extern int readlink(string path, byte[] buffer, int size);

        public static int Main(string[] args)
        {
            string verb = args.Length > 0 ? args[0].ToLowerInvariant() : string.Empty;
            if (args.Length < 2 || (verb != "start" && verb != "stop"))
            {
                Console.WriteLine("The syntax of this command is:\n\nNET [ START | STOP ] service");
                return 1;
            }
            string service = string.Join(" ", args, 1, args.Length - 1).Trim('"');
            string program = ConfigurationManager.AppSettings[service];
            if (string.IsNullOrEmpty(program) || !File.Exists(program))
            {
                Console.WriteLine("The service name is invalid.");
                return 2;
            }
            string folder = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH");
            string lockFile = Path.Combine(string.IsNullOrEmpty(folder) ? Path.GetTempPath() : folder,
                Path.GetFileNameWithoutExtension(program) + ".lock");
            int pid = Running(lockFile, program);
            return verb == "start" ? Start(service, program, lockFile, pid) : Stop(service, pid);
        }

        private static int Start(string service, string program, string lockFile, int pid)
        {
            if (pid != 0)
            {
                Console.WriteLine("The requested service has already been started.");
                return 2;
            }
            Console.WriteLine("The {0} service is starting.", service);
            ProcessStartInfo start = new ProcessStartInfo("mono-service", "-l:" + lockFile + " " + program);
            start.WorkingDirectory = Path.GetDirectoryName(program);
            start.UseShellExecute = false;
            Process.Start(start).WaitForExit();
            for (int i = 0; i < WaitSeconds * 10; i++)
            {
                Thread.Sleep(100);
                pid = Running(lockFile, program);
                if (pid != 0 && Listens(pid))
                {
                    Console.WriteLine("The {0} service was started successfully.", service);
                    return 0;
                }
            }
            Console.WriteLine("The {0} service could not be started.", service);
            return 2;
        }

        private static int Stop(string service, int pid)
        {
            if (pid == 0)
            {
                Console.WriteLine("The {0} service is not started.", service);
                return 2;
            }
            Console.WriteLine("The {0} service is stopping.", service);
            kill(pid, 15);
            for (int i = 0; i < WaitSeconds * 10 && Directory.Exists("/proc/" + pid); i++)
            {
                Thread.Sleep(100);
            }
            if (Directory.Exists("/proc/" + pid))
            {
                Console.WriteLine("The {0} service could not be stopped.", service);
                return 2;
            }
            Console.WriteLine("The {0} service was stopped successfully.", service);
            return 0;
        }

        /// <summary>
        /// The process id in the lock file, when that process is mono-service running the program; else 0.
        /// </summary>
        private static int Running(string lockFile, string program)
        {
            int pid;
            try
            {
                if (!int.TryParse(File.ReadAllText(lockFile).Trim(), out pid))
                {
                    return 0;
                }
                string commandLine = File.ReadAllText("/proc/" + pid + "/cmdline");
                return commandLine.Contains("mono-service") && commandLine.Contains(program) ? pid : 0;
            }
            catch (IOException)
            {
                return 0;
            }
        }

        /// <summary>
        /// Whether one of the process's sockets listens on TCP (state 0A in /proc/net/tcp and tcp6).
        /// </summary>
        private static bool Listens(int pid)
        {
            HashSet<string> sockets = new HashSet<string>();
            byte[] buffer = new byte[256];
            try
            {
                foreach (string fd in Directory.GetFiles("/proc/" + pid + "/fd"))
                {
                    int n = readlink(fd, buffer, buffer.Length);
                    string target = n > 0 ? Encoding.ASCII.GetString(buffer, 0, n) : string.Empty;
                    if (target.StartsWith("socket:["))
                    {
                        sockets.Add(target.Substring(8).TrimEnd(']'));
                    }
                }
                foreach (string table in new[] { "/proc/net/tcp", "/proc/net/tcp6" })
                {
                    foreach (string line in File.ReadAllLines(table))
                    {
                        string[] fields = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        if (fields.Length > 9 && fields[3] == "0A" && sockets.Contains(fields[9]))
                        {
                            return true;
                        }
                    }
                }
            }
            catch (IOException)
            {
            }
            catch (UnauthorizedAccessException)
            {
            }
            return false;
        }
    }
}
