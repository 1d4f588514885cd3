/*
 * Groups a header, the model tables and a batch of events into one object. Each part starts empty
 * and is filled through the returned references.
 */
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class RuntimeInitials
    {
        private PBFHeader m_header;
        private Tables m_tables;
        private List<SmEvent> m_batch;

        public RuntimeInitials()
        {
            m_header = new PBFHeader();
            m_tables = new Tables();
            m_batch = new List<SmEvent>();
        }

        public PBFHeader Header
        {
            get { return m_header; }
        }

        public Tables Tables
        {
            get { return m_tables; }
        }

        /// <summary>
        /// Live list; callers append events to it directly.
        /// </summary>
        public List<SmEvent> Batch
        {
            get { return m_batch; }
        }
    }
}
