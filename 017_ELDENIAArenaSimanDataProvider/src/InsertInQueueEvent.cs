/*
 * Places an entity into a queue at a recorded rank, clears its motion and records the queue's
 * ArrivalTime as a sync time. Undo takes the entity back out of the queue and restores its motion.
 * Parse reads the entity through the base class, then the queue and the rank.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public class InsertInQueueEvent : EntityEvent
    {
        #region Constants

        public const int Type = 3;

        #endregion

        #region Members
        int _Queue;
        int _Rank;
        MoveInfo _oldMoveInfo;
        #endregion

        #region Constructors

        public InsertInQueueEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        public InsertInQueueEvent(int entity, int queue, int rank) : base(entity)
        {
            _Queue = queue;
            _Rank = rank;
        }
        #endregion

        #region Properties

        public int Queue
        {
            get { return _Queue; }
        }

        public int Rank
        {
            get { return _Rank; }
        }

        public override string Name
        {
            get { return "InsertInQueue"; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Queue = file.ReadInt();
            _Rank = file.ReadInt();
        }
        #endregion

        #region Methods

        protected override bool Do(IRuntime rt)
        {
            // Both the entity and the queue must exist, or Do returns false. A filtered queue
            // returns true with no change.
            if (rt.State.Entities.ContainsKey(Entity) && rt.State.Queues.ContainsKey(Queue))
            {
                Queue queue = rt.State.Queues[Queue];
                if (queue.Filtered)
                    return true;

                Entity entity = rt.State.Entities[Entity];
                // The move info is cloned before it is reset, so Undo can restore it.
                _oldMoveInfo = entity.CloneMoveInfo();
                entity.ResetMoveInfo();
                // Each successful Do adds the queue's ArrivalTime to SyncTimes, and Undo does not
                // remove it.
                rt.State.SyncTimes.Add(queue.ArrivalTime);
                // Rank is lowered by one before being passed as AddContainer's position, so rank 1
                // becomes 0 and rank 3 becomes 2.
                entity.AddContainer(queue, Rank - 1);
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Undo looks up the entity and the queue without checking that they exist, so it
            // relies on Do having found both.
            Entity entity = rt.State.Entities[Entity];
            Queue queue = rt.State.Queues[Queue];
            if (queue.Filtered)
                return true;
            // The queue container is removed before the saved move info is applied.
            entity.RemoveContainer(queue);
            entity.SetMoveInfo(_oldMoveInfo);
            return true;
        }
        #endregion
    }
}
