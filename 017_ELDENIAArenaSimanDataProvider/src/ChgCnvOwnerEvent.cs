using System;
using System.Collections.Generic;
using System.Linq;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Represents an event of type ChgCnvOwner
    /// </summary>
    public class ChgCnvOwnerEvent : SmEvent
    {
        /// <summary>
        /// Type code identifying this event in the PBK stream.
        /// </summary>
        public const int Type = 21;

        private int _Conveyor;
        private int _OldEntity;
        private int _NewEntity;

        private IAnimationContainer _oldContainer;

        /// <summary>
        /// Create a new object from <see cref="ChgCnvOwnerEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="file">File from where the event will be read</param>
        /// <param name="docVersion">Version from the PBK file</param>
        public ChgCnvOwnerEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Create a new object from <see cref="ChgCnvOwnerEvent"/>
        /// class from the info provided
        /// </summary>
        public ChgCnvOwnerEvent(int cnv, int oldEntity, int newEntity)
        {
            _Conveyor = cnv;
            _OldEntity = oldEntity;
            _NewEntity = newEntity;
        }

        /// <summary>
        /// Conveyor related
        /// </summary>
        public int Conveyor
        {
            get { return _Conveyor; }
        }

        /// <summary>
        /// ID from the old Entity related
        /// </summary>
        public int OldEntity
        {
            get { return _OldEntity; }
        }

        /// <summary>
        /// ID from the new Entity related
        /// </summary>
        public int NewEntity
        {
            get { return _NewEntity; }
        }

        /// <summary>
        /// Name of the event
        /// </summary>
        public override string Name
        {
            get { return "ChgConveyOwner"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            _Conveyor = file.ReadInt();
            _OldEntity = file.ReadInt();
            _NewEntity = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            Entity e = rt.State.Entities[OldEntity];
            IAnimationContainer last = e.LastContainer;

            // Only an entity sitting on a conveyor link is detached. Otherwise nothing changes and
            // _oldContainer stays null.
            if (last is SegmentLink)
            {
                SegmentLink s = (SegmentLink)last;

                // Filtering is checked on the link's grandparent, so both parents must be set and
                // the grandparent unfiltered.
                if (s.Parent != null && 
                    s.Parent.Parent != null && 
                    !s.Parent.Parent.Filtered)
                {
                    s.Remove(e);

                    // Storing the container is the only sign Undo has that Do changed anything.
                    _oldContainer = last;
                    e.RemoveContainer(last);
                }
            }

            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity e = rt.State.Entities[OldEntity];

            // Null means Do left the entity where it was, so there is nothing to restore.
            if (_oldContainer != null)
            {
                e.AddContainer(_oldContainer, -1);
                ((SegmentLink)_oldContainer).Add(e);
            }

            return true;
        }
    }
}
