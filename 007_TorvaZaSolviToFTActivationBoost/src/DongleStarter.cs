/*
 * Runs a delayed, one-off check after startup. A minute after Start, it scans .lic files in the
 * server-local activation paths for a SERVER line containing FLEXID=. If one is found, it asks
 * flexControl to re-read licenses, and does so once more 90 seconds later. A string state field
 * moves from init to reread2 to done, or to stop via Stop. The one-shot timer is rearmed only from
 * the init step. Exceptions inside a step are traced and swallowed, leaving the state as it was.
 */
using System;
using TorvaZa.SolviTo.CmnRtne;
using System.Threading;
using System.IO;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    class DongleStarter
    {
        private ITrace tracer = null;
        private IRegistryOp regOp = null;
        private IFlexControl flexControl = null;

        private Timer stateTimer = null;
        private string state = "init";

        public DongleStarter(
            IFlexControl flexControl,
            IRegistryOp regOp,
            ITrace tracer)
        {
            this.flexControl = flexControl;
            this.regOp = regOp;
            this.tracer = tracer;
        }

        /// <summary>
        /// Acts only in the init state, so a repeated call, or a call after Stop, returns without
        /// creating another timer.
        /// </summary>
        public void Start()
        {
            lock (state)
            {
                if (state != "init")
                {
                    return;
                }

                tracer.Trace("DongleStarter.Start called");
                TimerCallback stateCb = new TimerCallback(ExecuteState);
                // A period of -1 makes the timer fire once; any later step is scheduled by
                // ExecuteState through Change.
                stateTimer = new Timer(stateCb, null, 60000, -1); // one minute initial delay
            }
        }

        public void Stop()
        {
            lock (state)
            {
                if (state == "stop")
                {
                    return;
                }
                // The timer is disarmed before it is disposed. Setting stop makes any callback
                // that still runs fall into the default case and do nothing.
                stateTimer.Change(-1, -1);
                stateTimer.Dispose();
                state = "stop";
                tracer.Trace("DongleStarter.Stop called");
            }
        }

        private void ExecuteState(object stateInfo)
        {
            lock (state)
            {
                try
                {
                    tracer.Trace("DongleStarter state: {0}", state);
                    switch (state)
                    {
                        case "init":
                            if (HasConcurrentDongleActivations())
                            {
                                flexControl.Reread();
                                state = "reread2";
                                // This is again one-shot: the timer fires once more into reread2,
                                // which gives the second and final re-read.
                                stateTimer.Change(90000, -1); // wait 90 seconds and try again one time
                            }
                            else
                            {
                                tracer.Trace("DongleStarter found no concurrent activations tied to a dongle, won't trigger re-read");
                                state = "done";
                            }
                            break;
                        case "reread2":
                            flexControl.Reread();
                            state = "done";
                            break;
                        case "done":
                        default:
                            // drop through
                            break;
                    }
                }
                catch (Exception e)
                {
                    tracer.Trace("DongleStarter.ExecuteState exception: \"{0}\"", e.Message);
                }
            }
        }
        /// <summary>
        /// Returns true at the first .lic file whose leading directive is a SERVER line containing
        /// FLEXID=. Paths that do not exist are skipped, and only the top level of each folder is
        /// searched.
        /// </summary>
        private bool HasConcurrentDongleActivations()
        {
            Set<string> pathSet = PathUtil.GetServerLocalActivationPaths(regOp, tracer);
            foreach (string path in pathSet)
            {
                if (Directory.Exists(path))
                {
                    string[] fileEntries = Directory.GetFiles(path, "*.lic");
                    foreach (string fileName in fileEntries)
                    {
                        using (StreamReader reader = File.OpenText(fileName))
                        {
                            string server = FindServerLine(reader);
                            if (server == null)
                            {
                                continue;
                            }
                            if (server.Contains("FLEXID="))
                            {
                                tracer.Trace("DongleStarter found concurrent activation tied to a dongle in \"{0}\"", fileName);
                                return true;
                            }
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Returns the first line that is neither blank nor a "#" comment, trimmed and uppercased,
        /// if it starts with "SERVER ". Otherwise it returns null, so a SERVER line after another
        /// directive is never found. For example, "  server host1 any" becomes "SERVER HOST1 ANY".
        /// Because of the uppercasing, the caller's FLEXID= check matches any case.
        /// </summary>
        private string FindServerLine(StreamReader reader)
        {
            string line = null;
            while ((line = reader.ReadLine()) != null)
            {
                // normalize
                line = line.Trim().ToUpper();
                if (line.Length >= 1 && !line.StartsWith("#"))
                {
                    if (line.StartsWith("SERVER "))
                    {
                        break;
                    }
                    line = null;
                    break;
                }
            }
            return line;
        }
    }
}
