/*
 * Replays an Accumulate record for one entity: Parse reads the base fields, then an int Go flag
 * and a double Distance, and Do sets the entity's stopped flag from Go. Do acts only when the
 * entity sits in a SegmentLink whose grandparent exists and is not filtered. It keeps the previous
 * flag and a changed marker so that Undo, called after Do on the same instance, can put the flag
 * back.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class AccumulateEvent : EntityEvent
    {
        #region Constants

        /// <summary>
        /// Hides the base class Type constant with this class's own value.
        /// </summary>
        public new const int Type = 16;

        #endregion

        #region Private Fields

        private int _Go;
        private double _Distance;

        private bool _oldEntityStopped;
        /// <summary>
        /// Set by each Do call; tells Undo whether _oldEntityStopped holds a value it should
        /// restore.
        /// </summary>
        private bool _changed;

        #endregion

        #region Public Properties

        public int Go
        {
            get { return _Go; }
        }

        public double Distance
        {
            get { return _Distance; }
        }

        public override string Name
        {
            get { return "Accumulate"; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public AccumulateEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Constructor for initialize an event
        /// </summary>
        public AccumulateEvent(
            int entity,
            int go,
            double distance)
            : base(entity)
        {
            _Go = go;
            _Distance = distance;
        }

        #endregion

        #region Wethods overrides

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Go = file.ReadInt();
            _Distance = file.ReadDouble();
        }

        protected override bool Do(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];

            SegmentLink segment = entity.GetContainer<SegmentLink>();
            // Reset before the checks, so a Do that skips the change leaves Undo with nothing to
            // restore rather than a stale value from an earlier run.
            _changed = false;
            if (segment != null
                && segment.Parent != null
                && segment.Parent.Parent != null
                && !segment.Parent.Parent.Filtered)
            {
                _oldEntityStopped = entity.EntityStopped;
                _changed = true;
                // Any nonzero Go stops the entity; for example Go = 1 gives EntityStopped = true,
                // and Go = 0 gives false.
                entity.EntityStopped = (Go != 0);
            }
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            if (_changed)
            {
                entity.EntityStopped = _oldEntityStopped;
            }
            return true;
        }

        #endregion

    }

}
