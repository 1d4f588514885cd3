using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A status notification of the simulation program, as passed on by ArenaEngine.StatusChanged.
    /// </summary>
    public class ArenaStatusEventArgs : EventArgs
    {
        private StatusType m_status;

        public ArenaStatusEventArgs(StatusType status)
        {
            m_status = status;
        }

        public StatusType Status
        {
            get { return m_status; }
        }
    }
}
