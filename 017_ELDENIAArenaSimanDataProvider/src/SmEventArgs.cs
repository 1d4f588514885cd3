using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// An event of the history that has just been done or undone, with the runtime it acted on.
    /// </summary>
    public class SmEventArgs : EventArgs
    {
        private IRuntime m_runtime;
        private SmEvent m_event;

        public SmEventArgs(IRuntime runtime, SmEvent evt)
        {
            m_runtime = runtime;
            m_event = evt;
        }

        public IRuntime Runtime
        {
            get { return m_runtime; }
        }

        public SmEvent Event
        {
            get { return m_event; }
        }
    }
}
