// Part of the simulation program's stand-in: the event channel of a run with animation. While a window is attached
// (IVisualization.AttachSimulationHandle) the program holds the named shared memory "ArenaSimulation.MMF" and the
// named events "ArenaSimulationEventWritten" and "ArenaSimulationEventRead". Each event record, in the binary layout
// of playback files, is written at offset 0; the program signals "written" and waits for "read" before the next one.
using System;
using System.IO.MemoryMappedFiles;
using System.Threading;

namespace ArenaApplication
{
    internal sealed class EventChannel : IDisposable
    {
        private const int Size = 4096;
        private readonly MemoryMappedFile m_mmf;
        private readonly MemoryMappedViewStream m_view;
        private readonly EventWaitHandle m_written;
        private readonly EventWaitHandle m_read;
        private volatile bool m_closed;

        public EventChannel()
        {
            m_mmf = MemoryMappedFile.CreateOrOpen("ArenaSimulation.MMF", Size);
            m_view = m_mmf.CreateViewStream();
            m_written = new EventWaitHandle(false, EventResetMode.AutoReset, "ArenaSimulationEventWritten");
            m_read = new EventWaitHandle(false, EventResetMode.AutoReset, "ArenaSimulationEventRead");
        }

        /// <summary>Writes one record and waits until the reader has taken it; false once the channel is closed.</summary>
        public bool Write(byte[] record)
        {
            try
            {
                lock (this)
                {
                    if (m_closed) return false;
                    m_view.Position = 0;
                    m_view.Write(record, 0, record.Length);
                    m_view.Flush();
                    m_written.Set();
                }
                while (!m_read.WaitOne(50))
                    if (m_closed) return false;
                return true;
            }
            catch (ObjectDisposedException)
            {
                return false;
            }
        }

        public void Dispose()
        {
            m_closed = true;
            lock (this)
            {
                m_view.Dispose();
                m_mmf.Dispose();
                m_written.Close();
                m_read.Close();
            }
        }
    }
}
