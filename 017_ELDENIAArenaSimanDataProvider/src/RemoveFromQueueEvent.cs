/*
 * Replays taking an entity out of a queue: Parse reads the base fields and the queue id, and Do
 * records the entity's index in the queue, its move info and its last container, then resets the
 * move info and removes that container. Undo re-adds the container at the recorded index and
 * restores the move info. The captured state lives in instance fields, so Undo must run on the
 * same instance after a Do that made the change.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;


namespace ELDENIA.Arena.SimanDataProvider
{
    public class RemoveFromQueueEvent : EntityEvent
    {
        #region Constants

        public new const int Type = 4;

        #endregion

        #region Private Fields

        private int _Queue;
        private IAnimationContainer _oldEntityContainer;
        private MoveInfo _oldMoveInfo;
        /// <summary>
        /// Index from queue.IndexOf, taken before the container is removed so that Undo can put the
        /// entity back at the same position.
        /// </summary>
        private int _oldRank;

        #endregion

        #region Public Properties

        public int Queue
        {
            get { return _Queue; }
        }

        public override string Name
        {
            get { return "RemoveFromQueue"; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>		
        public RemoveFromQueueEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Constructor for initialize an event
        /// </summary>
        public RemoveFromQueueEvent(
            int entity,
            int queue) : base(entity)
        {
            _Queue = queue;
        }

        #endregion

        #region Wethods overrides

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Queue = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // Missing entity or queue ids make Do return false; a filtered queue returns true with
            // no change.
            if (rt.State.Entities.ContainsKey(Entity) && rt.State.Queues.ContainsKey(Queue))
            {
                Queue queue = rt.State.Queues[Queue];
                if (!queue.Filtered)
                {
                    Entity entity = rt.State.Entities[Entity];
                    _oldRank = queue.IndexOf(entity);
                    _oldMoveInfo = entity.CloneMoveInfo();
                    entity.ResetMoveInfo();
                    // The container removed is the entity's last container, not one looked up from
                    // the queue id; Undo re-adds exactly this object.
                    _oldEntityContainer = entity.LastContainer;
                    entity.RemoveContainer(_oldEntityContainer);
                }
                return true;
            }
            else
                return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            Queue queue = rt.State.Queues[Queue];
            if (queue.Filtered)
                return true;

            entity.AddContainer(_oldEntityContainer, _oldRank);
            entity.SetMoveInfo(_oldMoveInfo);
            return true;
        }

        #endregion

    }

}
