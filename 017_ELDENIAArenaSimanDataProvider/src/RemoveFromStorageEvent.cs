/*
 * Two playback events that take an entity out of a storage and put it onto a conveyor link. Each
 * reads its ids from a PbkFile after the base fields, or takes them from its constructor. In Do,
 * each event first saves the values it is about to overwrite (move info, container, link moving
 * flag, displayable flag) in private fields. Undo then restores those values in reverse order.
 * Both events leave state untouched when the storage or conveyor is filtered, and Undo repeats
 * that check so it restores only what Do saved.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public class RemoveFromStorageEvent : EntityEvent
    {
        public const int Type = 6;

        #region Private Fields

        private int _Storage;
        /// <summary>
        /// Saved by Do so that Undo can re-attach the entity to the same container it left.
        /// </summary>
        private IAnimationContainer _oldEntityContainer;
        private MoveInfo _oldMoveInfo;

        #endregion

        #region Constructors

        public RemoveFromStorageEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
        }

        public RemoveFromStorageEvent(int entity, int storage)
            : base(entity)
        {
            _Storage = storage;
        }

        #endregion

        #region Public Methods

        public int Storage
        {
            get { return _Storage; }
        }

        #endregion

        #region Public Properties

        public override string Name
        {
            get { return "RemoveFromStorage"; }
        }

        #endregion

        #region Protected Methods

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);

            _Storage = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // Returns false only when the entity or storage id is unknown; a filtered storage
            // still counts as handled and returns true.
            if (rt.State.Entities.ContainsKey(Entity) && rt.State.Storages.ContainsKey(Storage))
            {
                var store = rt.State.Storages[Storage];
                if (!store.Filtered)
                {
                    var entity = rt.State.Entities[Entity];
                    // The clone is taken before ResetMoveInfo, so Undo gets back the motion the
                    // entity had before removal.
                    _oldMoveInfo = entity.CloneMoveInfo();
                    entity.ResetMoveInfo();
                    // LastContainer must be read before RemoveContainer, because afterwards it
                    // would no longer refer to the container being left.
                    _oldEntityContainer = entity.LastContainer;
                    entity.RemoveContainer(_oldEntityContainer);
                }
                return true;
            }
            return false;
        }

        #endregion

        protected override bool Undo(IRuntime rt)
        {
            var entity = rt.State.Entities[Entity];
            var store = rt.State.Storages[Storage];

            if (!store.Filtered)
            {
                // Restores the container first and the move info second, the reverse of Do's
                // order.
                entity.AddContainer(_oldEntityContainer, -1);
                entity.SetMoveInfo(_oldMoveInfo);
            }
            return true;
        }
    }

    public class AccessCnvEvent : EntityEvent
    {
        public const int Type = 13;

        #region Private Fields

        private int _Link;
        private int _Conveyor;
        /// <summary>
        /// Stored as an int; Do treats any non-zero value as moving, so 0 gives false and 2 gives
        /// true.
        /// </summary>
        private int _Moving;

        private bool _oldMoving;
        private MoveInfo _oldMoveInfo;
        private bool _oldDisplayable;

        #endregion

        #region Constructors

        public AccessCnvEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
        }

        public AccessCnvEvent(int entity, int link, int cnv, int moving)
            : base(entity)
        {
            _Link = link;
            _Conveyor = cnv;
            _Moving = moving;
        }

        #endregion

        #region Public Methods

        public int Link
        {
            get { return _Link; }
        }

        public int Conveyor
        {
            get { return _Conveyor; }
        }

        public int Moving
        {
            get { return _Moving; }
        }

        #endregion

        #region Public Properties

        public override string Name
        {
            get { return "AccessConveyor"; }
        }

        #endregion

        #region Protected Methods

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);

            // Read order Link, Conveyor, Moving must match the record layout that follows the base
            // fields.
            _Link = file.ReadInt();

            _Conveyor = file.ReadInt();
            _Moving = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // Do returns true in every case that completes, including when the conveyor is
            // filtered.
            var cnv = rt.State.Conveyors[Conveyor];
            if (!cnv.Filtered)
            {
                var entity = rt.State.Entities[Entity];
                var link = cnv.Segment.Links[Link];
                _oldMoving = link.Moving;
                link.Moving = Moving != 0;
                _oldMoveInfo = entity.CloneMoveInfo();
                entity.SetMoveInfo(1, 1, 1);
                // Duration is read after the new move info is set; Undo does not remove this entry
                // from SyncTimes.
                rt.State.SyncTimes.Add(entity.Duration);
                _oldDisplayable = entity.Displayable;
                entity.Displayable = true;
                link.Add(entity);
                // The link becomes the entity's last container, which is what Undo removes.
                entity.AddContainer(link, -1);
            }
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            var entity = rt.State.Entities[Entity];
            var cnv = rt.State.Conveyors[Conveyor];
            // A filtered conveyor had nothing changed by Do, so there is nothing to restore.
            if (cnv.Filtered)
                return true;
            var link = cnv.Segment.Links[Link];

            // Reverses Do step by step: leave the container, drop from the link, then restore
            // displayable, move info and the link's moving flag.
            entity.RemoveContainer(entity.LastContainer);
            link.Remove(entity);
            entity.Displayable = _oldDisplayable;
            entity.SetMoveInfo(_oldMoveInfo);
            link.Moving = _oldMoving;
            return true;
        }

        #endregion
    }
}
