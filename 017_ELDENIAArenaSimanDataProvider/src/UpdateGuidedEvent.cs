/*
 * Applies a recorded guided-transporter update to one unit. Actions 1 and 2 set the unit moving,
 * and Action 1 first places it in an intersection's parking or on a network link. Actions 3 and 4
 * stop the unit. Any other action value changes nothing but still returns true. Parse reads the
 * entity through the base class, then seven ints for transporter, unit, link index, position,
 * direction, length and action, and finally a double velocity. Undo replays the same action
 * branches using the saved stopped flag and move info.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class UpdateGuidedEvent : EntityEvent
    {
        #region Constants
        public const int Type = 19;

        #endregion

        #region Members
        int _Transporter;
        int _Unit;
        /// <summary>
        /// The sign of this value picks the target when Action is 1. Negative means the parking of
        /// intersection -LinkInx, zero means no container, and positive is a NetLinks key.
        /// </summary>
        int _LinkInx;
        int _LinkPos;
        int _LinkDir;
        int _LinkLen;
        int _Action;
        double _Velocity;
        bool _oldEntityStopped;
        MoveInfo _oldMoveInfo;
        #endregion

        #region Constructors

        public UpdateGuidedEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        public UpdateGuidedEvent(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int action, double velocity)
            : base(entity)
        {
            _Transporter = transporter;
            _Unit = unit;
            _LinkInx = linkInx;
            _LinkPos = linkPos;
            _LinkDir = linkDir;
            _LinkLen = linkLen;
            _Action = action;
            _Velocity = velocity;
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

        public int LinkInx
        {
            get { return _LinkInx; }
        }

        public int LinkPos
        {
            get { return _LinkPos; }
        }

        public int LinkDir
        {
            get { return _LinkDir; }
        }

        public int LinkLen
        {
            get { return _LinkLen; }
        }

        public int Action
        {
            get { return _Action; }
        }

        public double Velocity
        {
            get { return _Velocity; }
        }

        public override string Name
        {
            get { return "UpdateGuidedTrs"; }
        }

        #endregion

        #region Serialization
        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _LinkInx = file.ReadInt();
            _LinkPos = file.ReadInt();
            _LinkDir = file.ReadInt();
            _LinkLen = file.ReadInt();
            _Action = file.ReadInt();
            _Velocity = file.ReadDouble();
        }
        #endregion

        #region Methods
        protected override bool Do(IRuntime rt)
        {
            // The transporter is indexed without an existence check. A filtered transporter
            // returns true with no change.
            Transporter transporter = rt.State.Transporters[Transporter];
            if (transporter.Filtered)
                return true;
            Entity entity = rt.State.Entities[Entity];
            TransporterUnit unit = transporter.Units[Unit];

            switch (Action)
            {
                case 1:
                case 2:
                    // Actions 1 and 2 share this body, but only Action 1 places the unit in a
                    // container before the motion update.
                    if (Action == 1)
                    {
                        if (LinkInx < 0)
                        {
                            // The intersection case saves and clears the stop flag, parks the unit
                            // and then breaks out of the whole switch, skipping the move-info and
                            // sync-time steps. For example, LinkInx = -4 parks the unit in
                            // Intersections[4].Parking.
                            _oldEntityStopped = unit.EntityStopped;
                            unit.EntityStopped = false;
                            Intersection intersection = rt.State.Intersections[-LinkInx];
                            unit.AddContainer(intersection.Parking, -1);
                            break;
                        }
                        // A zero link index with Action 1 also leaves the switch, so neither the
                        // container nor the motion changes.
                        if (LinkInx == 0)
                            break;
                        NetLink link = rt.State.NetLinks[LinkInx];
                        // The link's Length is overwritten with the recorded length. Undo later
                        // removes the unit from the link but leaves this Length in place.
                        link.Length = LinkLen;
                        unit.Direction = LinkDir;
                        unit.LinkPosition = LinkPos;
                        unit.AddContainer(link, -1);
                    }
                    // Action 2, and Action 1 with a positive link index, reach this point. The
                    // flag and move info are saved before they change so Undo can restore them.
                    _oldEntityStopped = unit.EntityStopped;
                    unit.EntityStopped = false;
                    _oldMoveInfo = unit.CloneMoveInfo();
                    unit.LinkPosition = LinkPos;
                    // The first argument is LinkLen / Velocity, an int divided by a double, so the
                    // division is floating point. For example, 100 / 4.0 gives 25. A zero or
                    // negative velocity uses 1 instead, so there is no division by zero.
                    unit.SetMoveInfo(Velocity > 0 ? LinkLen / Velocity : 1, LinkDir, Velocity);
                    // The unit's Duration is added to the runtime's sync times, and Undo does not
                    // remove it.
                    rt.State.SyncTimes.Add(unit.Duration);
                    break;
                case 3:
                case 4:
                    // Actions 3 and 4 save the flag and move info, then stop the unit by setting
                    // Duration to 1 and Velocity to 0 directly.
                    _oldEntityStopped = unit.EntityStopped;
                    unit.EntityStopped = true;
                    _oldMoveInfo = unit.CloneMoveInfo();
                    unit.Duration = 1;
                    unit.Velocity = 0;
                    break;
            }
            return true;
        }

        /// <summary>
        /// Undo must see the same Action and LinkInx as Do did, because it follows the same
        /// branches to reverse them.
        /// </summary>
        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            Transporter transporter = rt.State.Transporters[Transporter];
            if (transporter.Filtered)
                return true;
            TransporterUnit unit = transporter.Units[Unit];

            switch (Action)
            {
                case 1:
                case 2:
                    if (Action == 1)
                    {
                        if (LinkInx < 0)
                        {
                            // The intersection case removes the parking container and restores
                            // only the stop flag, because Do saved no move info on this path.
                            Intersection intersection = rt.State.Intersections[-LinkInx];
                            unit.RemoveContainer(intersection.Parking);
                            unit.EntityStopped = _oldEntityStopped;
                            break;
                        }
                        // A zero link index changed nothing in Do, so there is nothing to reverse.
                        if (LinkInx == 0)
                            break;
                        NetLink link = rt.State.NetLinks[LinkInx];
                        unit.RemoveContainer(link);
                    }
                    // Restores the move info Do cloned before changing the motion, then the
                    // stopped flag.
                    unit.SetMoveInfo(_oldMoveInfo);
                    unit.EntityStopped = _oldEntityStopped;
                    break;
                case 3:
                case 4:
                    // The stop actions restore the saved motion and the flag.
                    unit.SetMoveInfo(_oldMoveInfo);
                    unit.EntityStopped = _oldEntityStopped;
                    break;
            }
            return true;
        }
        #endregion
    }
}
