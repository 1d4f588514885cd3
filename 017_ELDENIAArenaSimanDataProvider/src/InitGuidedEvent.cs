/*
 * Replays the initial placement of one guided transporter unit. Parse reads the base entity fields
 * first, then the transporter, unit, link index, position, direction, length and state, in that
 * order. Do sets the unit's state and puts the unit into a container chosen by the sign of the
 * link index. Undo takes the unit out of that same container and restores the old state, using the
 * fields Do saved.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The initial place and state of a guided transporter unit: on a network link (at a position,
    /// in a direction) or, for a negative link index, parked at an intersection.
    /// </summary>
    public class InitGuidedEvent : EntityEvent
    {
        public const int Type = 25;

        private int _Transporter;
        private int _Unit;
        private int _LinkInx;
        private int _LinkPos;
        private int _LinkDir;
        private int _LinkLen;
        private int _State;

        /// <summary>
        /// Saved by Do for Undo: the state that was replaced, and the container the unit was added
        /// to.
        /// </summary>
        private TransporterState _oldState;
        private IAnimationContainer _container;

        public InitGuidedEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
        }

        public InitGuidedEvent(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int state)
            : base(entity)
        {
            _Transporter = transporter;
            _Unit = unit;
            _LinkInx = linkInx;
            _LinkPos = linkPos;
            _LinkDir = linkDir;
            _LinkLen = linkLen;
            _State = state;
        }

        public int Transporter { get { return _Transporter; } }
        public int Unit { get { return _Unit; } }
        public int LinkInx { get { return _LinkInx; } }
        public int LinkPos { get { return _LinkPos; } }
        public int LinkDir { get { return _LinkDir; } }
        public int LinkLen { get { return _LinkLen; } }
        public int State { get { return _State; } }

        public override string Name
        {
            get { return "InitGuided"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _LinkInx = file.ReadInt();
            _LinkPos = file.ReadInt();
            _LinkDir = file.ReadInt();
            _LinkLen = file.ReadInt();
            _State = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // An unknown transporter makes Do fail. A filtered transporter counts as done with no
            // change, and Undo skips it the same way.
            if (!rt.State.Transporters.ContainsKey(Transporter))
                return false;

            Transporter trn = rt.State.Transporters[Transporter];
            if (trn.Filtered)
                return true;

            TransporterUnit unit = trn.Units[Unit];
            _oldState = unit.State;
            unit.State = (TransporterState)State;
            _container = null;
            // A negative index is an intersection number, so -3 parks the unit in the parking of
            // intersection 3. A positive index is a network link, whose length, and the unit's
            // direction and position, are taken from the event. Zero leaves _container null, which
            // AddContainer ignores, so only the state changes.
            if (LinkInx < 0)
            {
                _container = rt.State.Intersections[-LinkInx].Parking;
            }
            else if (LinkInx > 0)
            {
                NetLink link = rt.State.NetLinks[LinkInx];
                link.Length = LinkLen;
                unit.Direction = LinkDir;
                unit.LinkPosition = LinkPos;
                _container = link;
            }
            // Rank -1 appends the unit at the end of the container instead of inserting it at a
            // queue rank.
            unit.AddContainer(_container, -1);
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Transporter trn = rt.State.Transporters[Transporter];
            if (trn.Filtered)
                return true;
            TransporterUnit unit = trn.Units[Unit];
            // RemoveContainer returns false for a null container, so for a link index of 0 only
            // the state is undone.
            unit.RemoveContainer(_container);
            unit.State = _oldState;
            return true;
        }
    }
}
