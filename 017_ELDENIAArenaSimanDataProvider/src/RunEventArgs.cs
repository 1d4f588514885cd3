using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The state a TimeEngine has just entered.
    /// </summary>
    public class RunEventArgs : EventArgs
    {
        private TimeEngineState m_state;

        public RunEventArgs(TimeEngineState state)
        {
            m_state = state;
        }

        public TimeEngineState State
        {
            get { return m_state; }
        }
    }
}
