/*
 * Replays a recorded change of one transporter unit's state against the runtime's transporter
 * table and reverses it on Undo. Parse reads the transporter, unit and state as three ints in that
 * order. Do saves the unit's previous state. When the new state is not Busy and the unit has an
 * animation, Do also detaches that animation's last container and keeps it. Undo puts the
 * container and the state back from those saved fields, so it depends on Do having run on the same
 * instance first.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class ChgTrnStateEvent : SmEvent
    {
        #region Constants
        public const int Type = 11;


        #endregion

        #region Members
        int _Transporter;
        int _Unit;
        int _State;
        TransporterState _oldState;
        IAnimationContainer _oldContainer;
        #endregion

        #region Constructors
        public ChgTrnStateEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        /// <summary>
        /// This in-memory constructor sets the three fields directly instead of reading them from a
        /// playback file.
        /// </summary>
        public ChgTrnStateEvent(int trn, int unit, int state)
        {
            _Transporter = trn;
            _Unit = unit;
            _State = state;
        }
        #endregion

        #region Properties

        public int Transporter
        {
            get { return _Transporter; }
        }

        public int Unit
        {
            get { return _Unit; }
        }

        public int State
        {
            get { return _State; }
        }

        public override string Name
        {
            get { return "ChangeTransporterState"; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _State = file.ReadInt();
        }
        #endregion

        #region  Methods
        protected override bool Do(IRuntime rt)
        {
            // An unknown transporter id makes Do return false. A filtered transporter counts as
            // handled and returns true without any change.
            if (rt.State.Transporters.ContainsKey(Transporter))
            {
                Transporter transporter = rt.State.Transporters[Transporter];
                if (transporter.Filtered)
                    return true;
                // Unit is used directly as an index into Units, with no range check here.
                TransporterUnit unit = transporter.Units[Unit];

                _oldState = unit.State;
                unit.State = (TransporterState)State;
                // This test runs after the new state has been assigned, so it checks the new
                // state, not the old one.
                if (unit.State != TransporterState.Busy && unit.Animation != null)
                {
                    _oldContainer = unit.Animation.LastContainer;
                    unit.Animation.RemoveContainer(_oldContainer);
                }
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Unlike Do, Undo looks the transporter up without first checking that it exists.
            Transporter transporter = rt.State.Transporters[Transporter];
            if (transporter.Filtered)
                return true;
            TransporterUnit unit = transporter.Units[Unit];
            // The unit's current state is still the one Do set, so the container is re-added
            // exactly when Do removed it. The old state is restored only after that check.
            if (unit.State != TransporterState.Busy && unit.Animation != null)
                unit.Animation.AddContainer(_oldContainer, -1);
            unit.State = _oldState;
            return true;
        }
        #endregion
    }
}
