/*
 * Replays placing an entity into a storage: Parse reads the base fields and then the storage id,
 * Do saves and resets the entity's move info and adds the storage as one of its containers, and
 * Undo removes that container and restores the saved move info. Both skip the change when the
 * storage is filtered, so Undo mirrors Do only while the Filtered flag stays the same between the
 * two calls.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class InsertInStorageEvent : EntityEvent
    {
        #region Constants

        public new const int Type = 5;

        #endregion

        #region Private Fields

        private int _Storage;
        /// <summary>
        /// Copy taken in Do before the reset and given back to the entity in Undo.
        /// </summary>
        private MoveInfo _oldMoveInfo;

        #endregion

        #region Public Properties

        public int Storage
        {
            get { return _Storage; }
        }
        public override string Name
        {
            get { return "InsertInStorage"; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public InsertInStorageEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Constructor for initialize an event
        /// </summary>
        public InsertInStorageEvent(
            int entity,
            int storage)
            : base(entity)
        {
            _Storage = storage;
        }

        #endregion

        #region Wethods overrides

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Storage = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // Returns false when either id is missing from the runtime state; a filtered storage
            // still counts as handled and returns true.
            if (rt.State.Entities.ContainsKey(Entity) && rt.State.Storages.ContainsKey(Storage))
            {
                Storage storage = rt.State.Storages[Storage];
                if (!storage.Filtered)
                {
                    Entity entity = rt.State.Entities[Entity];
                    _oldMoveInfo = entity.CloneMoveInfo();
                    entity.ResetMoveInfo();
                    // Passes -1 as the rank argument rather than a recorded position.
                    entity.AddContainer(storage, -1);
                }
                return true;
            }
            else
                return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            Queue queue = rt.State.Storages[Storage];
            if (queue.Filtered)
                return true;

            entity.RemoveContainer(queue);
            entity.SetMoveInfo(_oldMoveInfo);
            return true;
        }

        #endregion

    }

}
