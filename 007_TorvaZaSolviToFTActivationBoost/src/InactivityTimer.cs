/*
 * Calls the given handler once after a full delay in which Reset was not called again. Each Reset
 * pushes the deadline back to the full delay. Stop cancels and discards the timer, so the next
 * Reset creates a fresh one. The handler runs on a thread-pool thread.
 */
using System;
using System.Threading;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    class InactivityTimer
    {
        private int inactivityDelayMilliseconds;
        private ITrace tracer;
        private Timer inactivityTimer;
        private EventHandler inactivityEvent;
        public InactivityTimer(int inactivityDelayMilliseconds, EventHandler inactivityEvent, ITrace tracer)
        {
            this.inactivityDelayMilliseconds = inactivityDelayMilliseconds;
            this.tracer = tracer;
            this.inactivityEvent = inactivityEvent;
        }
        /// <summary>
        /// The first call creates a one-shot timer; later calls rearm it, including after it has
        /// already fired.
        /// </summary>
        public void Reset()
        {

            if (inactivityTimer == null)
            {
                TimerCallback cb = new TimerCallback(OnInactivity);
                inactivityTimer = new Timer(cb, null, inactivityDelayMilliseconds, -1);
            }
            else
            {
                inactivityTimer.Change(inactivityDelayMilliseconds, -1);
            }
        }

        public void Stop()
        {
            if (inactivityTimer != null)
            {
                // Change(-1, -1) disarms the timer, and setting it to null lets Reset create a new
                // one.
                inactivityTimer.Change(-1, -1);
                inactivityTimer.Dispose();
                inactivityTimer = null;
            }
        }
        private void OnInactivity(Object state)
        {
            inactivityEvent(this, new EventArgs());
        }
    }
}
