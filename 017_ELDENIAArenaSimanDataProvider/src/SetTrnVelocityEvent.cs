/*
 * Replays a velocity change for one unit of a transporter: Do stores the unit's current velocity
 * and writes the new one, and Undo writes the stored value back. Both return false when the
 * transporter id is not in the runtime state and return true without any change when the
 * transporter is filtered. Unlike the entity events, it derives from SmEvent, and its initializing
 * constructor takes no entity.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;


namespace ELDENIA.Arena.SimanDataProvider
{
    public class SetTrnVelocityEvent : SmEvent
    {
        #region Constants

        public new const int Type = 27;

        #endregion

        #region Private Fields

        private int _Transporter;
        private int _Unit;
        private double _Velocity;
        /// <summary>
        /// Holds the velocity seen by the last Do that changed it; if Undo runs without a prior Do
        /// on this instance, it writes the default 0.0.
        /// </summary>
        private double _oldVelocity;

        #endregion

        #region Public Properties

        public int Transporter
        {
            get { return _Transporter; }
        }

        public int Unit
        {
            get { return _Unit; }
        }

        public double Velocity
        {
            get { return _Velocity; }
        }

        public override string Name
        {
            get { return "SetTrnVelocity"; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public SetTrnVelocityEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Constructor for initialize an event
        /// </summary>
        public SetTrnVelocityEvent(
            int trn,
            int unit,
            double velocity)
        {
            _Transporter = trn;
            _Unit = unit;
            _Velocity = velocity;
        }

        #endregion

        #region Wethods overrides

        /// <summary>
        /// Reads the fields in this order: transporter as int, unit as int, velocity as double.
        /// </summary>
        protected override void Parse(PbkFile file, int docVersion)
        {
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _Velocity = file.ReadDouble();
        }

        protected override bool Do(IRuntime rt)
        {
            int key = Transporter;
            if (rt.State.Transporters.ContainsKey(key))
            {
                Transporter transporter = rt.State.Transporters[key];
                if (!transporter.Filtered)
                {
                    // For example, with Transporter 3, Unit 0 and Velocity 2.5, Do saves unit 0's
                    // current velocity and sets it to 2.5, and Undo sets it back.
                    TransporterUnit unit = transporter.Units[Unit];
                    _oldVelocity = unit.Velocity;
                    unit.Velocity = Velocity;
                }
                return true;
            }
            else
                return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            int key = Transporter;
            if (rt.State.Transporters.ContainsKey(key))
            {
                Transporter transporter = rt.State.Transporters[key];
                if (!transporter.Filtered)
                {
                    TransporterUnit unit = transporter.Units[Unit];

                    unit.Velocity = _oldVelocity;
                }

                return true;
            }
            else
                return false;
        }

        #endregion
    }
}
