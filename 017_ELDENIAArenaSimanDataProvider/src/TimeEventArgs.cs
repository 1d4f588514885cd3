using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// One tick of a TimeEngine: the window [OldTime, Time) of simulated time. OldTime -1 marks the
    /// first tick of a run. A handler sets Stop to end the run after this tick.
    /// </summary>
    public class TimeEventArgs : EventArgs
    {
        private double m_oldTime;
        private double m_time;

        public TimeEventArgs(double oldTime, double time)
        {
            m_oldTime = oldTime;
            m_time = time;
        }

        public double OldTime
        {
            get { return m_oldTime; }
        }

        public double Time
        {
            get { return m_time; }
        }

        public bool Stop { get; set; }
    }
}
