using System;
using System.Threading;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Clock of a playback. Start (from Stopped) enters PreRun then Running, and every Interval
    /// seconds raises TimeEvent for the next window of TimeStep time units: the first tick of a run
    /// has OldTime -1 and Time 0, then [0, TimeStep), [TimeStep, 2 TimeStep) and so on. A handler that
    /// sets args.Stop stops the engine. Pause keeps the time; Start resumes from it. Ticks run one at
    /// a time on the shell's main window thread (as the live engine's events do), or on a pool thread
    /// when there is no shell.
    /// </summary>
    public class TimeEngine
    {
        private readonly object m_lock = new object();
        private TimeEngineState m_state = TimeEngineState.Stopped;
        private double m_time = -1;
        private System.Threading.Timer m_timer;

        public event TimeEventHandler TimeEvent;
        public event RunEventHandler StateChangeEvent;

        public TimeEngine()
        {
            TimeStep = 1.0;
            Interval = 0.05;
            m_timer = new System.Threading.Timer(Tick);
        }

        /// <summary>
        /// Simulated time units per tick.
        /// </summary>
        public double TimeStep { get; set; }

        /// <summary>
        /// Seconds between ticks.
        /// </summary>
        public double Interval { get; set; }

        public TimeEngineState State
        {
            get { return m_state; }
        }

        /// <summary>
        /// End of the last window raised, -1 before the first tick of a run.
        /// </summary>
        public double Time
        {
            get { return m_time; }
        }

        public void Start()
        {
            lock (m_lock)
            {
                if (m_state == TimeEngineState.Running)
                    return;
                if (m_state == TimeEngineState.Stopped)
                {
                    m_time = -1;
                    SetState(TimeEngineState.PreRun);
                }
                SetState(TimeEngineState.Running);
                Schedule();
            }
        }

        public void Pause()
        {
            lock (m_lock)
            {
                if (m_state == TimeEngineState.Running)
                {
                    m_timer.Change(Timeout.Infinite, Timeout.Infinite);
                    SetState(TimeEngineState.Paused);
                }
            }
        }

        public void Stop()
        {
            lock (m_lock)
            {
                m_timer.Change(Timeout.Infinite, Timeout.Infinite);
                if (m_state != TimeEngineState.Stopped)
                    SetState(TimeEngineState.Stopped);
            }
        }

        private void Schedule()
        {
            m_timer.Change((int)Math.Max(1, Interval * 1000), Timeout.Infinite);
        }

        private void Tick(object state)
        {
            System.Windows.Forms.Form ui = ELDENIA.ADK.UI.CServiceManager.IsInitialized ? ELDENIA.ADK.UI.CServiceManager.Instance.Parent : null;
            if (ui != null && ui.InvokeRequired)
            {
                try { ui.Invoke(new Action(RunTick)); }
                catch (ObjectDisposedException) { }
                catch (InvalidOperationException) { }
            }
            else
                RunTick();
        }

        private void RunTick()
        {
            lock (m_lock)
            {
                if (m_state != TimeEngineState.Running)
                    return;

                TimeEventArgs args = (m_time < 0) ? new TimeEventArgs(-1, 0) : new TimeEventArgs(m_time, m_time + TimeStep);
                m_time = args.Time;
                if (TimeEvent != null)
                    TimeEvent(this, args);

                if (args.Stop)
                    Stop();
                else if (m_state == TimeEngineState.Running)
                    Schedule();
            }
        }

        private void SetState(TimeEngineState state)
        {
            m_state = state;
            if (StateChangeEvent != null)
                StateChangeEvent(this, new RunEventArgs(state));
        }
    }
}
