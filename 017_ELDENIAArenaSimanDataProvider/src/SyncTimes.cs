/*
 * Maps simulated times to wall-clock windows so playback can be paced in real time. SyncTimes is a
 * dictionary keyed by the simulated end time of a delay. Outside real-time mode, Add(duration)
 * records a SyncTime that starts at the current TNOW and replaces any entry with the same end
 * time. Each SyncTime converts simulated time to seconds at the properties' seconds per frame
 * divided by time units per frame. Update rescales every entry to the current rate while keeping
 * the remaining fraction of each delay.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class SyncTimes : IDictionary<double, SyncTime>
    {
        private RuntimeState m_parent;
        private Dictionary<double, SyncTime> m_dictionary;

        public SyncTimes(RuntimeState parent)
        {
            m_parent = parent;
            m_dictionary = new Dictionary<double, SyncTime>();
        }

        public void Update()
        {
            // Iterates a snapshot of the values rather than the live collection.
            SyncTime[] times = new SyncTime[m_dictionary.Count];
            m_dictionary.Values.CopyTo(times, 0);
            foreach (SyncTime syncTime in times)
            {
                syncTime.UpdateMachineTime();
            }
        }

        public void Add(double duration)
        {
            // Zero or negative durations add nothing, and neither does any duration in real-time
            // mode.
            if (duration > 0 && m_parent.Parent.Properties.RealTimeMode == false)
            {
                // The key is the simulated end time; for example, TNOW 3 with duration 2 gives key
                // 5.
                double key = m_parent.TNOW + duration;
                SyncTime syncTime = new SyncTime(m_parent, duration);
                if (m_dictionary.ContainsKey(key))
                {
                    m_dictionary[key] = syncTime;
                }
                else
                {
                    m_dictionary.Add(key, syncTime);
                }
            }
        }

        #region IDictionary<double,SyncTime> Members

        /// <summary>
        /// Takes the caller's key and throws on a duplicate, unlike the public Add(duration), which
        /// overwrites.
        /// </summary>
        void IDictionary<double, SyncTime>.Add(double key, SyncTime value)
        {
            m_dictionary.Add(key, value);
        }

        public bool ContainsKey(double key)
        {
            return m_dictionary.ContainsKey(key);
        }

        public ICollection<double> Keys
        {
            get { return m_dictionary.Keys; }
        }

        public bool Remove(double key)
        {
            return m_dictionary.Remove(key);
        }

        public bool TryGetValue(double key, out SyncTime value)
        {
            return m_dictionary.TryGetValue(key, out value);
        }

        public ICollection<SyncTime> Values
        {
            get { return m_dictionary.Values; }
        }

        public SyncTime this[double key]
        {
            get
            {
                return m_dictionary[key];
            }
            set
            {
                m_dictionary[key] = value;
            }
        }

        #endregion

        #region ICollection<KeyValuePair<double,SyncTime>> Members

        void ICollection<KeyValuePair<double, SyncTime>>.Add(KeyValuePair<double, SyncTime> item)
        {
            ((ICollection<KeyValuePair<double, SyncTime>>)m_dictionary).Add(item);
        }

        public void Clear()
        {
            m_dictionary.Clear();
        }

        bool ICollection<KeyValuePair<double, SyncTime>>.Contains(KeyValuePair<double, SyncTime> item)
        {
            return ((ICollection<KeyValuePair<double, SyncTime>>)m_dictionary).Contains(item);
        }

        void ICollection<KeyValuePair<double, SyncTime>>.CopyTo(KeyValuePair<double, SyncTime>[] array, int arrayIndex)
        {
            ((ICollection<KeyValuePair<double, SyncTime>>)m_dictionary).CopyTo(array, arrayIndex);
        }

        public int Count
        {
            get { return m_dictionary.Count; }
        }

        bool ICollection<KeyValuePair<double, SyncTime>>.IsReadOnly
        {
            get { return ((ICollection<KeyValuePair<double, SyncTime>>)m_dictionary).IsReadOnly; }
        }

        bool ICollection<KeyValuePair<double, SyncTime>>.Remove(KeyValuePair<double, SyncTime> item)
        {
            return ((ICollection<KeyValuePair<double, SyncTime>>)m_dictionary).Remove(item);
        }

        public IEnumerator<KeyValuePair<double, SyncTime>> GetEnumerator()
        {
            return ((IEnumerable<KeyValuePair<double, SyncTime>>)m_dictionary).GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return ((System.Collections.IEnumerable)m_dictionary).GetEnumerator();
        }

        #endregion
    }


    /// <summary>
    /// One delay expressed both in simulated time (start and duration) and in wall-clock time
    /// (StartTime and EndTime).
    /// </summary>
    public class SyncTime
    {
        private RuntimeState m_state;
        private double m_smStartTime;
        private double m_smDuration;
        private double m_Duration;
        public SyncTime(RuntimeState state, double duration)
        {
            m_state = state;
            m_smStartTime = state.TNOW;
            m_smDuration =  duration;
            // A ratio of 1 schedules the full duration from now, and true sets StartTime to now.
            UpdateMachineTime(1, true);
        }

        public override string ToString()
        {
            return string.Format("Simulation start time - {0}, Simulation duration - {1}", m_smStartTime, m_smDuration);
        }

        public DateTime StartTime { get; private set; }        
        public DateTime EndTime { get; private set; }

        public void UpdateMachineTime()
        {
            // Keeps the remaining fraction under the current rate. Example: an old duration of 10
            // s with 4 s left gives a ratio of 0.4. If the rate doubles, the new duration is 20 s,
            // EndTime becomes now plus 8 s, and StartTime becomes now minus 12 s.
            UpdateMachineTime((EndTime - DateTime.Now).TotalSeconds / m_Duration, false);
            StartTime = EndTime.Subtract(TimeSpan.FromSeconds(m_Duration));
        }

        protected void UpdateMachineTime(double durationRatio, bool updateStartTime)
        {
            SimulationProperties props = m_state.Parent.Properties;
            // Example: 0.5 seconds per frame over 2 time units per frame is 0.25 s per unit, so a
            // simulated duration of 8 becomes 2 seconds.
            m_Duration = (props.SecondsPerFrame / props.TimeUnitsPerFrame) * m_smDuration;

            DateTime currentTime = DateTime.Now;
            try
            {
                EndTime = currentTime.AddSeconds(m_Duration * durationRatio);
            }
            catch (ArgumentOutOfRangeException)
            {//end time out of range
                // AddSeconds throws when the result falls outside the DateTime range; the end time
                // then falls back to now.
                EndTime = currentTime;
            }
            if (updateStartTime)
            {
                StartTime = currentTime;
            }
        }

        public DateTime GetCurrentSyncTime()
        {
            SimulationProperties props = m_state.Parent.Properties;
            // Example: a start at simulated time 3, TNOW 5 and 0.25 s per unit give StartTime plus
            // 0.5 s.
            double secDelta = (props.SecondsPerFrame / props.TimeUnitsPerFrame) * (m_state.TNOW - m_smStartTime);

            return StartTime.AddSeconds(secDelta);
        }
    }
}
