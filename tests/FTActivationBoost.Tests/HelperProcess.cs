/*
 * Runs the helper as a child process with a private Mono registry folder, learns its TCP port from
 * the registry file the helper writes, and lets tests exchange packets with it. The constructor
 * starts it through script, which gives it a pseudo-terminal, or through mono-service, and gathers
 * stdout and stderr into one buffer. It then polls with WaitFor until a port is recorded and a
 * connection is accepted. Each Send opens a new connection and reads until a whole length-prefixed
 * answer has arrived. Dispose stops the process and deletes the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using TorvaZa.SolviTo.FTActivationBoost;

namespace FTActivationBoost.Tests
{
    /// <summary>
    /// The helper started as the README starts it (mono FTActivationBoost.exe -console, under a pseudo-terminal so
    /// that it waits for a key, or under mono-service), with its own Mono registry folder.
    /// </summary>
    public class HelperProcess : IDisposable
    {
        public static readonly int[] Ports = { 54967, 54977, 54987, 55967, 55977, 55987, 61967, 61977, 61987 };

        private readonly Process process;
        private readonly bool asService;
        /// <summary>
        /// The output and error handlers run on other threads, so every access to this buffer takes
        /// its lock.
        /// </summary>
        private readonly StringBuilder output = new StringBuilder();
        public string Folder { get; private set; }
        public string RegistryFolder { get { return Path.Combine(Folder, "registry"); } }
        public int Port { get; private set; }

        /// <summary>
        /// xUnit needs a public parameterless constructor for a class fixture; it starts the
        /// console form with no licence path.
        /// </summary>
        public HelperProcess() : this(false) { }

        /// <param name="licencePath">When given, the licence server's search path ("License" of the FlexNet
        /// service key, in Mono's registry files) before the helper starts.</param>
        internal HelperProcess(bool asService, string licencePath = null)
        {
            // Remembered so Dispose knows to signal the service form before it sends key presses.
            this.asService = asService;
            Folder = Path.Combine(Path.GetTempPath(), "ftaboost-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(RegistryFolder);
            if (licencePath != null)
            {
                // Mono keeps each key as a lower-cased folder path holding values.xml. The value
                // is written before the helper starts so the helper reads it at startup.
                string key = Path.Combine(RegistryFolder, "LocalMachine", "software", "flexlm license manager", "solvito activation service");
                Directory.CreateDirectory(key);
                File.WriteAllText(Path.Combine(key, "values.xml"), "<values><value name=\"License\" type=\"string\">" + licencePath + "</value></values>");
            }
            string exeFolder = Path.GetDirectoryName(typeof(HelperProcess).Assembly.Location);
            ProcessStartInfo start = asService
                ? new ProcessStartInfo("mono-service", "--debug -l:" + Path.Combine(Folder, "service.lock") + " FTActivationBoost.exe")
                : new ProcessStartInfo("script", "-qfec \"mono FTActivationBoost.exe -console\" /dev/null");
            start.WorkingDirectory = exeFolder;
            start.UseShellExecute = false;
            // Standard input is redirected so PressKey can send keys to the console form.
            start.RedirectStandardInput = true;
            start.RedirectStandardOutput = true;
            start.RedirectStandardError = true;
            // MONO_REGISTRY_PATH points the helper's registry at the private folder, and
            // MONO_IOMAP=all makes Mono map file path case and separators.
            start.EnvironmentVariables["MONO_REGISTRY_PATH"] = RegistryFolder;
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            process = new Process { StartInfo = start };
            process.OutputDataReceived += (s, e) => { lock (output) output.AppendLine(e.Data); };
            process.ErrorDataReceived += (s, e) => { lock (output) output.AppendLine(e.Data); };
            process.Start();
            // The asynchronous reads can only begin after Start, and they keep a full pipe from
            // blocking the helper.
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            try
            {
                // ReadRecordedPort returns 0 until the value exists, so WaitFor keeps trying it
                // for up to 30 seconds.
                Port = WaitFor(ReadRecordedPort, 30);
                // the port is recorded just before the listener starts; wait until it accepts
                WaitFor(Accepts, 10);
            }
            catch (Exception)
            {
                // If the constructor throws, the caller never gets the object, so this is the only
                // place that can stop the process and remove the folder.
                Dispose();
                throw;
            }
        }

        public string Output
        {
            get { lock (output) return output.ToString(); }
        }

        public bool HasExited
        {
            get { return process.HasExited; }
        }

        /// <summary>The port recorded in HKLM\Software\Fenlevio Software\Solvito Activation, value "Helper TCP Port".</summary>
        public int ReadRecordedPort()
        {
            // Mono lower-cases key names in the folder path, unlike the key's spelling in the
            // summary.
            string file = Path.Combine(RegistryFolder, "LocalMachine", "software", "fenlevio software", "solvito activation", "values.xml");
            try
            {
                // A file that is missing or only half written raises IOException or XmlException;
                // both give 0, so the caller polls again.
                foreach (XElement value in XDocument.Load(file).Root.Elements("value"))
                {
                    if ((string)value.Attribute("name") == "Helper TCP Port")
                        return int.Parse(value.Value);
                }
            }
            catch (IOException) { }
            catch (System.Xml.XmlException) { }
            return 0;
        }

        /// <summary>
        /// Returns 1 or 0 rather than bool so it fits WaitFor's probe.
        /// </summary>
        private int Accepts()
        {
            try
            {
                using (TcpClient client = new TcpClient())
                {
                    client.Connect(IPAddress.Loopback, Port);
                    // an empty packet, which the helper drops unanswered
                    client.GetStream().Write(new byte[4], 0, 4);
                    return 1;
                }
            }
            catch (SocketException)
            {
                return 0;
            }
        }

        /// <summary>
        /// Tries the probe every 100 ms, seconds × 10 times, and returns the first non-zero result.
        /// For example, 30 seconds allows 300 tries. A probe therefore cannot report 0 as a real
        /// value.
        /// </summary>
        public static int WaitFor(Func<int> probe, int seconds)
        {
            for (int i = 0; i < seconds * 10; i++)
            {
                int result = probe();
                if (result != 0)
                    return result;
                Thread.Sleep(100);
            }
            throw new TimeoutException("helper did not get there in time");
        }

        /// <summary>Sends a packet to the helper and returns its answer, or null when it closes without one.</summary>
        internal Packet Send(Packet request)
        {
            // An empty byte array means the helper closed the connection without answering.
            byte[] answer = SendBytes(request.GetBytes());
            return answer.Length == 0 ? null : new Packet(answer);
        }

        internal Packet Send(params string[] keysAndValues)
        {
            Packet request = new Packet();
            for (int i = 0; i < keysAndValues.Length; i += 2)
                request[keysAndValues[i]] = keysAndValues[i + 1];
            return Send(request);
        }

        public byte[] SendBytes(byte[] data)
        {
            using (TcpClient client = new TcpClient())
            {
                client.Connect(IPAddress.Loopback, Port);
                // After 20 seconds a blocked read fails with an exception instead of hanging the
                // test run.
                client.ReceiveTimeout = 20000;
                NetworkStream stream = client.GetStream();
                stream.Write(data, 0, data.Length);
                MemoryStream received = new MemoryStream();
                byte[] buffer = new byte[65536];
                int n;
                while ((n = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    received.Write(buffer, 0, n);
                    byte[] sofar = received.ToArray();
                    // The answer is complete once the byte count reaches the little-endian length
                    // prefix plus 4; for example, a prefix of 10 stops the read at 14 bytes. If
                    // the helper closes first, whatever arrived, possibly nothing, is returned.
                    if (sofar.Length >= 4 && sofar.Length >= BitConverter.ToInt32(sofar, 0) + 4)
                        break;
                }
                return received.ToArray();
            }
        }

        public void PressKey()
        {
            // The console form waits for a key, and this reaches it through the pseudo-terminal
            // set up by script.
            process.StandardInput.Write("x");
            process.StandardInput.Flush();
        }

        public bool WaitForExit(int milliseconds)
        {
            return process.WaitForExit(milliseconds);
        }

        /// <summary>Asks mono-service's helper to stop, as the system does (SIGTERM to the pid in its lock file).</summary>
        public void StopService()
        {
            // mono-service writes the helper's pid into the lock file passed with -l at start.
            string pid = File.ReadAllText(Path.Combine(Folder, "service.lock")).Trim();
            Process.Start("kill", "-TERM " + pid).WaitForExit();
        }

        public void Dispose()
        {
            try
            {
                if (!process.HasExited)
                {
                    if (asService)
                        StopService();
                    // Key presses go to both forms. If the process has not exited within 10
                    // seconds, it is killed.
                    PressKey();
                    PressKey();
                    if (!process.WaitForExit(10000))
                        process.Kill();
                }
            }
            catch (Exception) { }
            // The folder is deleted even when stopping failed, and errors are swallowed so
            // disposal never throws.
            try { Directory.Delete(Folder, true); } catch (Exception) { }
        }
    }
}
