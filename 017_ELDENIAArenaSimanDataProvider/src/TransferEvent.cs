using System;
using System.Collections.Generic;
using System.Linq;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Represents an event of type Transfer
    /// </summary>
    public class TransferEvent : EntityEvent
    {
        /// <summary>
        /// Type code identifying this event in the PBK stream.
        /// </summary>
        public const int Type = 10;

        private int _BegStation;
        private int _EndStation;
        private double _Duration;
        private int _Path;
        private int _Transporter;
        private int _Unit;
        private int _Block;
        private int _Direction;
        private double _Velocity;

        private Path _oldPath;
        private IAnimationContainer _oldEntityContainer;
        private IAnimationContainer _oldTrnUnitContainer;
        private MoveInfo _oldMoveInfo;
        private SimanBlockType _oldBlock;

        private bool _removePath;
        private bool _moved;

        /// <summary>
        /// Create a new object from <see cref="TransferEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="file">File from where the event will be read</param>
        /// <param name="docVersion">Version from the PBK file</param>
        public TransferEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Create a new object from <see cref="TransferEvent"/>
        /// class from the info provided
        /// </summary>
        public TransferEvent(int entity, int begStation, int endStation, double duration, int path, int transporter, int unit,
            int block, int direction, double velocity)
            : base(entity)
        {
            _BegStation = begStation;
            _EndStation = endStation;
            _Duration = duration;
            _Path = path;
            _Transporter = transporter;
            _Unit = unit;
            _Block = block;
            _Direction = direction;
            _Velocity = velocity;
        }

        /// <summary>
        /// ID from Station 1 related
        /// </summary>
        public int BegStation
        {
            get { return _BegStation; }
        }

        /// <summary>
        /// ID from Station 2 related
        /// </summary>
        public int EndStation
        {
            get { return _EndStation; }
        }

        /// <summary>
        /// Duration time related (Time to spend from a station X to Y)
        /// </summary>
        public double Duration
        {
            get { return _Duration; }
        }

        /// <summary>
        /// If is 0, a missing path is created as loose
        /// If not 0, a missing path is created as rigid
        /// </summary>
        public int Path
        {
            get { return _Path; }
        }

        /// <summary>
        /// ID related a transporters
        /// </summary>
        public int Transporter
        {
            get { return _Transporter; }
        }

        /// <summary>
        /// ID related a unit inside of a transporter
        /// </summary>
        public int Unit
        {
            get { return _Unit; }
        }

        /// <summary>
        /// Type of the Animation will fit into the transporter
        /// </summary>
        public int Block
        {
            get { return _Block; }
        }

        /// <summary>
        /// Direction of the entity
        /// </summary>
        public int Direction
        {
            get { return _Direction; }
        }

        /// <summary>
        /// Velocity relevant
        /// </summary>
        public double Velocity
        {
            get { return _Velocity; }
        }

        /// <summary>
        /// Name of the event
        /// </summary>
        public override string Name
        {
            get { return "Transfer"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);

            _BegStation = file.ReadInt();
            _EndStation = file.ReadInt();
            _Duration = file.ReadDouble();
            _Path = file.ReadInt();
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _Block = file.ReadInt();
            // Direction is not in the file, so parsed events always pass 0 to SetMoveInfo.
            _Direction = 0;
            _Velocity = file.ReadDouble();
        }

        protected override bool Do(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];

            _moved = false;

            // A zero or negative station ID on either side means no movement, and the event still
            // returns true.
            if (this.BegStation > 0 && EndStation > 0)
            {
                Station begin = rt.State.Stations[BegStation];
                Station end = rt.State.Stations[EndStation];
                Path p = rt.State.Paths.GetPath(begin, end);

                // A missing path between the stations is created and registered. _removePath tells
                // Undo to take it out again.
                if (p == null)
                {
                    // Path 0 gives a loose path; any other value gives a rigid one.
                    p = new Path(begin, end, (Path == 0) ? PathType.Loose : PathType.Rigid);

                    rt.State.Paths.Add(p);
                    _removePath = true;
                }
                else
                {
                    _removePath = false;
                }

                // Only Path 0 moves the entity. With a rigid path, the path is found or created
                // but the entity stays in place.
                if (!p.Filtered && Path == 0)
                {
                    _moved = true;
                    _oldMoveInfo = entity.CloneMoveInfo();
                    entity.SetMoveInfo(Duration, Direction, Velocity);

                    // The new move duration is added to SyncTimes.
                    rt.State.SyncTimes.Add(entity.Duration);

                    // The old path is saved before AssignAnimationPath replaces it.
                    _oldPath = entity.Path; //Salva o Estado Antigo

                    AssignAnimationPath(entity, p);

                    // The entity leaves its station container, which is kept so Undo can add it
                    // back.
                    _oldEntityContainer = entity.GetContainer<Station>();
                    entity.RemoveContainer(_oldEntityContainer);
                }

                return true;
            }

            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];

            if (BegStation <= 0 || EndStation <= 0)
                return true;

            Station begin = rt.State.Stations[BegStation];
            Station end = rt.State.Stations[EndStation];
            Path p = rt.State.Paths.GetPath(begin, end);

            if (Transporter > 0 && _oldTrnUnitContainer != null)
            {
                Transporter trn = rt.State.Transporters[Transporter];
                TransporterUnit unit = trn.Units[Unit];

                // A path that Do created is removed again. Otherwise the saved old path is
                // reassigned.
                if (_removePath)
                {
                    rt.State.Paths.Remove(p);
                }
                else
                {
                    AssignAnimationPath(unit, _oldPath);
                }

                unit.SetMoveInfo(_oldMoveInfo);
                unit.Block = _oldBlock;

                unit.AddContainer(_oldTrnUnitContainer, -1);
                entity.RemoveContainer(unit);
            }
            else
            {
                if (_removePath)
                {
                    rt.State.Paths.Remove(p);
                }
                else if (_moved)
                {
                    AssignAnimationPath(entity, _oldPath);
                }

                if (_moved)
                {
                    entity.SetMoveInfo(_oldMoveInfo);
                    entity.AddContainer(_oldEntityContainer, -1);
                }
            }

            return true;
        }
    }
}
