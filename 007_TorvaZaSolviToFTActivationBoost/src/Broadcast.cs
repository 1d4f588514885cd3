using System;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Tells the clients (FTACore's ActivationBoostClient) of events in the helper. Each event has a
    /// REG_DWORD counter under HKLM\Software\Fenlevio Software\Solvito Activation\Broadcast, named after
    /// the event ("searchpathupdated", "rereadstarted"), which is raised by one each time the event
    /// happens; clients watch the counter.
    /// </summary>
    internal class Broadcast
    {
        private const string BroadcastKey = @"Software\Fenlevio Software\Solvito Activation\Broadcast";
        private ITrace tracer;
        private IRegistryOp regOp;
        private object lockObj = new object();

        public Broadcast(ITrace tracer, IRegistryOp regOp)
        {
            this.tracer = tracer;
            this.regOp = regOp;
        }

        public void SearchPathUpdated()
        {
            Send("searchpathupdated");
        }

        public void RereadStarted()
        {
            Send("rereadstarted");
        }

        /// <summary>
        /// Removes the counters, so no client is left watching a helper that has gone.
        /// </summary>
        public void Close()
        {
            try
            {
                regOp.HKLMRecursiveDelete(BroadcastKey);
            }
            catch (Exception e)
            {
                tracer.Trace("Broadcast.Close exception: {0}", e.Message);
            }
        }

        private void Send(string message)
        {
            lock (lockObj)
            {
                try
                {
                    uint count = 0;
                    object previous = regOp.HKLMRead(BroadcastKey, message);
                    if (previous != null)
                    {
                        count = unchecked(Convert.ToUInt32(previous) + 1);
                    }
                    regOp.HKLMWrite(BroadcastKey, message, count.ToString(), "REG_DWORD", false);
                    tracer.Trace("Broadcast {0} ({1})", message, count);
                }
                catch (Exception e)
                {
                    tracer.Trace("Broadcast.Send {0} exception: {1}", message, e.Message);
                }
            }
        }
    }
}
