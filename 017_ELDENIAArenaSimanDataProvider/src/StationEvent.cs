/*
 * Moves an entity, or the transporter unit carrying it, into a station. The sign of Transporter
 * picks the case. A positive value sends unit Unit of that transporter into the station's parking.
 * Zero puts the entity into the station itself. A negative value puts the entity on link Unit of
 * conveyor -Transporter. In each case Do saves the old move info, path and container, then clears
 * the motion and path. Undo reverses the same branch. Parse reads the entity, station, transporter
 * and unit in that order.
 */
using ELDENIA.Arena.Framework.Animations;
using ELDENIA.Arena.Framework.Paths;
namespace ELDENIA.Arena.SimanDataProvider
{
    public class StationEvent : EntityEvent
    {
        #region Constants

        public const int Type = 9;

        #endregion

        #region Members

        int _Station;
        int _Transporter;
        int _Unit;
        Path _oldPath;
        /// <summary>
        /// Holds whichever container Do removed. That is the unit's last container, the entity's
        /// Station container, or, on the conveyor branch, the entity's last container.
        /// </summary>
        IAnimationContainer _oldEntityContainer;
        MoveInfo _oldMoveInfo;
        #endregion

        #region Constructors
        public StationEvent(PbkFile file, int docVersion) : base(file, docVersion) { }
        public StationEvent(int entity, int station, int transporter, int unit) : base(entity)
        {
            _Station = station;
            _Transporter = transporter;
            _Unit = unit;
        }
        #endregion

        #region Properties

        public int Station
        {
            get { return _Station; }
        }

        public int Transporter
        {
            get { return _Transporter; }
        }

        public int Unit
        {
            get { return _Unit; }
        }

        public override string Name
        {
            get { return "Station"; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Station = file.ReadInt();
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
        }
        #endregion

        #region Methods

        protected override bool Do(IRuntime rt)
        {
            // The station is looked up without an existence check. A filtered station makes Do
            // return true without touching anything.
            Station station = rt.State.Stations[Station];
            if (station.Filtered)
                return true;
            Entity entity = rt.State.Entities[Entity];

            if (Transporter > 0)
            {
                // The transporter's unit moves from where it is into the station's parking.
                TransporterUnit unit = rt.State.Transporters[Transporter].Units[Unit];
                _oldMoveInfo = unit.CloneMoveInfo();
                unit.ResetMoveInfo();
                // The path is saved before AssignAnimationPath clears it with null, so Undo can
                // reassign it.
                _oldPath = unit.Path;
                AssignAnimationPath(unit, null);
                _oldEntityContainer = unit.LastContainer;
                // The old container is removed before the parking is added, and that removed
                // container is what Undo restores.
                unit.RemoveContainer(_oldEntityContainer);
                unit.AddContainer(station.Parking, -1);
            }
            else
            {
                _oldMoveInfo = entity.CloneMoveInfo();
                entity.ResetMoveInfo();
                _oldPath = entity.Path;
                AssignAnimationPath(entity, null);
                // The previous station container (on a conveyor, the link the entity is on) is
                // kept so that Undo can put the entity back where it was; a conveyor arrival puts
                // it on the conveyor's link Unit.
                _oldEntityContainer = (Transporter == 0) ? entity.GetContainer<Station>() : entity.LastContainer;
                entity.RemoveContainer(_oldEntityContainer);
                // The cast gives both arms of the conditional the common type IAnimationContainer.
                // For example, Transporter = -3 and Unit = 2 select Conveyors[3].Segment.Links[2].
                entity.AddContainer((Transporter == 0) ? station : (IAnimationContainer)rt.State.Conveyors[-Transporter].Segment.Links[Unit], -1);
            }
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            Station station = rt.State.Stations[Station];
            if (station.Filtered)
                return true;

            // On the transporter branch the path and move info are restored before the containers
            // are swapped. The other branches swap containers first.
            if (Transporter > 0)
            {
                Transporter transporter = rt.State.Transporters[Transporter];
                TransporterUnit unit = transporter.Units[Unit];
                AssignAnimationPath(unit, _oldPath);
                unit.SetMoveInfo(_oldMoveInfo);
                // The unit leaves the station's parking and goes back into the container it left
                // in Do.
                unit.RemoveContainer(station.Parking);
                unit.AddContainer(_oldEntityContainer, -1);
            }
            else if (Transporter < 0)
            {
                // Negating Transporter recovers the conveyor key Do used, for example -3 becomes
                // 3, so the same link is removed.
                Conveyor conveyor = rt.State.Conveyors[-Transporter];
                SegmentLink segLink = conveyor.Segment.Links[Unit];
                entity.RemoveContainer(segLink);
                entity.AddContainer(_oldEntityContainer, -1);
                AssignAnimationPath(entity, _oldPath);
                entity.SetMoveInfo(_oldMoveInfo);
            }
            else
            {
                // The zero case takes the entity out of the station and returns it to its saved
                // Station container.
                entity.RemoveContainer(station);
                entity.AddContainer(_oldEntityContainer, -1);
                AssignAnimationPath(entity, _oldPath);
                entity.SetMoveInfo(_oldMoveInfo);
            }

            return true;
        }
        #endregion
    }
}
