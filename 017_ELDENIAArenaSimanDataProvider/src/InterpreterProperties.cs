using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Run settings of a playback: the time base and replications come from the file's header, the
    /// speed is the time engine's (time units per tick, seconds per tick).
    /// </summary>
    public class InterpreterProperties : SimulationProperties
    {
        private TimeEngine m_timeEngine;
        private PBFHeader m_header;
        private bool m_enableAnimation = true;
        private bool m_realTimeMode;
        private double m_visualizationSpeed = 1.0;

        public InterpreterProperties(TimeEngine timeEngine, PBFReader reader)
        {
            m_timeEngine = timeEngine;
            m_header = reader.Initials.Header;
        }

        public override double TimeUnitsPerFrame
        {
            get { return m_timeEngine.TimeStep; }
            set
            {
                if (value != m_timeEngine.TimeStep)
                {
                    m_timeEngine.TimeStep = value;
                    OnTimeUnitsPerFrameChanged();
                }
            }
        }

        public override double SecondsPerFrame
        {
            get { return m_timeEngine.Interval; }
        }

        /// <summary>
        /// The header holds the simulation program's time unit code (smTimeUnits).
        /// </summary>
        public override EngineTimeUnits BaseTimeUnits
        {
            get { return (EngineTimeUnits)Enum.Parse(typeof(EngineTimeUnits), ((smTimeUnits)m_header.BaseTimeUnits).ToString().Substring(2)); }
        }

        public override double HoursPerDay
        {
            get { return m_header.HoursPerDay; }
        }

        /// <summary>
        /// The header holds the start as an automation date (days since 30 December 1899).
        /// </summary>
        public override DateTime StartDateTime
        {
            get { return DateTime.FromOADate(m_header.StartDateTime); }
        }

        public override bool UseCurrentStartDateTime
        {
            get { return false; }
        }

        public override int NumberOfReplications
        {
            get { return m_header.MaxReplications; }
        }

        public override bool EnableAnimation
        {
            get { return m_enableAnimation; }
            set { m_enableAnimation = value; }
        }

        public override bool RealTimeMode
        {
            get { return m_realTimeMode; }
            set { m_realTimeMode = value; }
        }

        public override double VisualizationSpeed
        {
            get { return m_visualizationSpeed; }
            set { m_visualizationSpeed = value; }
        }
    }
}
