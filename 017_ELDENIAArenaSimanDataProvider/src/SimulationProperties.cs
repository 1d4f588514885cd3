using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Run settings of a simulation engine: the animation speed (time units per frame and seconds
    /// per frame), the model's time base and replications, and the animation switches.
    /// </summary>
    public abstract class SimulationProperties
    {
        public event EventHandler TimeUnitsPerFrameChanged;

        public abstract double TimeUnitsPerFrame { get; set; }
        public abstract double SecondsPerFrame { get; }
        public abstract EngineTimeUnits BaseTimeUnits { get; }
        public abstract double HoursPerDay { get; }
        public abstract DateTime StartDateTime { get; }
        public abstract bool UseCurrentStartDateTime { get; }
        public abstract int NumberOfReplications { get; }
        public abstract bool EnableAnimation { get; set; }
        public abstract bool RealTimeMode { get; set; }
        public abstract double VisualizationSpeed { get; set; }

        protected virtual void OnTimeUnitsPerFrameChanged()
        {
            if (TimeUnitsPerFrameChanged != null)
                TimeUnitsPerFrameChanged(this, EventArgs.Empty);
        }
    }
}
