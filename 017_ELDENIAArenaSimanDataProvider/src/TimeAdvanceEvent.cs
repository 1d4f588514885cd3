using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Represents an event of type TimeAdvanceEvent
    /// </summary>
    public class TimeAdvanceEvent : SmEvent
    {
        public const int Type = 0;

        private double _TNow;
        private double _Duration;

        /// <summary>
        /// Create a new object from <see cref="TimeAdvanceEvent"/>
        /// class from the info provided
        /// </summary>
        public TimeAdvanceEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
            
        }

        /// <summary>
        /// Create a new object from <see cref="TimeAdvanceEvent"/>
        /// class from the info provided
        /// </summary>
        public TimeAdvanceEvent(double tnow, double duration)
        {
            _TNow = tnow;
            _Duration = duration;
        }

        /// <summary>
        /// Time now
        /// </summary>
        public double TNow
        {
            get { return _TNow; }
        }

        /// <summary>
        /// Duration
        /// </summary>
        public double Duration
        {
            get { return _Duration; }
        }

        /// <summary>
        /// Name of the event, in this case TimeAdvance
        /// </summary>
        public override string Name
        {
            get { return "TimeAdvance"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            _TNow = file.ReadDouble();
            _Duration = file.ReadDouble();
        }

        public override string ToString()
        {
            return string.Format("TNow={0}", _TNow);
        }

        protected override bool Do(IRuntime rt)
        {
            // The clock is set to an absolute time, not incremented, so running Do twice gives the
            // same result.
            rt.State.TNOW = TNow;
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            // The previous clock is derived from the event's own values rather than saved state.
            // For example, TNow 50 with Duration 5 restores 45.
            rt.State.TNOW = TNow - Duration;
            return true;
        }
    }
}
