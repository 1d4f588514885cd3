using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Xunit;

namespace FTActivationBoost.Tests
{
    /// <summary>
    /// The helper's start in console and service mode, its port and its background work.
    /// </summary>
    public class StartTests
    {
        [Fact]
        public void Console_TakesTheFirstFreePort_StartsTheWatchers_KeepsTheLicencePath_StopsOnAKey()
        {
            string licenceFolder = Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar);
            // hold the first free port of the helper's list, so that it has to take a later one
            TcpListener taken = null;
            int takenIndex = -1;
            for (int i = 0; i < HelperProcess.Ports.Length - 1 && taken == null; i++)
            {
                try
                {
                    taken = new TcpListener(IPAddress.Loopback, HelperProcess.Ports[i]);
                    taken.Start();
                    takenIndex = i;
                }
                catch (SocketException)
                {
                    taken = null;
                }
            }
            try
            {
                using (HelperProcess helper = new HelperProcess(false, licenceFolder))
                {
                    int index = Array.IndexOf(HelperProcess.Ports, helper.Port);
                    Assert.True(index > takenIndex, "port " + helper.Port + " is not after the taken " + HelperProcess.Ports[takenIndex]);
                    Assert.NotNull(helper.Send("command", "getinfo")["version"]);

                    // the start messages come before "service started"; the port may accept before that line is out
                    HelperProcess.WaitFor(() => helper.Output.Contains("service started") ? 1 : 0, 15);
                    string output = helper.Output;
                    foreach (string started in new[] { "AutoServerRefresher started", "Dongle watcher started", "DongleStarter.Start called",
                                                       "BorrowSync started", "PathSync.Start", "LogonDetector started", "service started" })
                    {
                        Assert.Contains(started, output);
                    }
                    // the licence path read at start is written back with its folder, not the dongle folder alone
                    Assert.Contains("Setting server path (License) to \"" + licenceFolder + ";", output);
                    // and merged into the rich search path, which the helper reads back
                    Assert.Equal(licenceFolder, helper.Send("command", "readsearchpath")["text_0"]);

                    helper.PressKey();
                    // the listener thread and the main thread report their ends in either order
                    HelperProcess.WaitFor(() => helper.Output.Contains("tranceiver thread exiting") && helper.Output.Contains("service stopped") ? 1 : 0, 15);
                    helper.PressKey();
                    Assert.True(helper.WaitForExit(10000));
                }
            }
            finally
            {
                taken.Stop();
            }
        }

        [Fact]
        public void StopCommand_EndsTheListener()
        {
            using (HelperProcess helper = new HelperProcess())
            {
                Assert.Null(helper.Send("command", "stop"));
                HelperProcess.WaitFor(() => helper.Output.Contains("tranceiver thread exiting") ? 1 : 0, 15);
                Assert.Throws<SocketException>(() => helper.Send("command", "getinfo"));
            }
        }

        [Fact]
        public void ServiceMode_RunsUnderMonoService()
        {
            using (HelperProcess helper = new HelperProcess(true))
            {
                Assert.NotNull(helper.Send("command", "getinfo")["version"]);
                helper.StopService();
                Assert.True(helper.WaitForExit(20000), "the service did not stop");
                Assert.Throws<SocketException>(() => helper.Send("command", "getinfo"));
            }
        }
    }
}
