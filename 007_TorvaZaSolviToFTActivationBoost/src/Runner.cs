using System;
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    internal class Runner
    {
        StringBuilder outputData;

        public int Run(string fileName, string arguments, int timeout, out string output)
        {
            int exitCode = -1;
            output = String.Empty;

            outputData = new StringBuilder();

            if (String.IsNullOrEmpty(fileName))
            {
                return exitCode;
            }

            // Process.Close releases the handle only; the started program keeps running.
            Process process = new Process();
            process.StartInfo.FileName = fileName;
            process.StartInfo.Arguments = arguments;
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.CreateNoWindow = true;
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.StartInfo.RedirectStandardOutput = true;
            process.OutputDataReceived += OutputHandler;

            try
            {
                process.Start();
                process.BeginOutputReadLine();
                // exitCode stays -1 if the process does not exit within the timeout.
                if (process.WaitForExit(timeout))
                {
                    process.WaitForExit();
                    exitCode = process.ExitCode;
                }
            }
            finally
            {
                process.Close();
            }

            lock (outputData)
            {
                output = outputData.ToString();
            }
            return exitCode;
        }

        /// This overload can run a command with its arguments included on the command line (e.g. atcmdsvr.exe foo.xml).
        /// This style of input is caller-beware, e.g. Run("/c del \"bad path.txt\"");
        public int Run(string command, int timeout, out string output)
        {
            output = String.Empty;
            if (String.IsNullOrEmpty(command))
            {
                return -1;
            }

            // separate the filename from arguments at the first whitespace
            string[] split = command.Split(new char[] { }, 2, StringSplitOptions.RemoveEmptyEntries);
            if (split.Length < 1)
            {
                return -1;
            }

            string arguments = split.Length > 1 ? split[1] : String.Empty;
            return Run(split[0], arguments, timeout, out output);
        }

        void OutputHandler(object sender, DataReceivedEventArgs e)
        {
            // Same lock that Run takes to read the collected output.
            lock(outputData)
            {
                outputData.AppendLine(e.Data);
            }
        }
    }
}
