using System;
using System.Linq;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Represents an event of type ChgResourceEntity
    /// </summary>
    public class ChgResourceEntityEvent : ResourceEvent
    {
        /// <summary>
        /// Type code identifying this event in the PBK stream.
        /// </summary>
        public const int Type = 8;

        private int _Entity;

        private int _Units;

        private MoveInfo _oldMoveInfo;

        private bool _Applied;

        /// <summary>
        /// Create a new object from <see cref="ChgResourceEntityEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="file">File from where the event will be read</param>
        /// <param name="docVersion">Version from the PBK file</param>
        public ChgResourceEntityEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Create a new object from <see cref="ChgResourceEntityEvent"/>
        /// class from the info provided
        /// </summary>
        public ChgResourceEntityEvent(int resource, int entity, int units)
            : base(resource)
        {
            _Entity = entity;
            _Units = units;
        }

        /// <summary>
        /// ID from the entity related to the event
        /// </summary>
        public int Entity
        {
            get { return _Entity; }
        }

        /// <summary>
        /// Units related (1 seizes, otherwise releases)
        /// </summary>
        public int Units
        {
            get { return _Units; }
        }

        /// <summary>
        /// Name of the event
        /// </summary>
        public override string Name
        {
            get { return "ChgResourceEntity"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            // ResourceEvent reads the resource ID first, so it comes before the entity and units
            // fields.
            base.Parse(file, docVersion);

            _Entity = file.ReadInt();
            _Units = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // Both IDs must exist; otherwise false is returned and nothing changes.
            if (rt.State.Resources.ContainsKey(Resource) &&
               rt.State.Entities.ContainsKey(Entity))
            {
                Resource r = rt.State.Resources[Resource];
                _Applied = !r.Filtered;

                if (!r.Filtered)
                {
                    Entity e = rt.State.Entities[Entity];

                    // The move info is saved before it is reset, so Undo can put the entity back
                    // into its earlier motion.
                    _oldMoveInfo = e.CloneMoveInfo();
                    e.ResetMoveInfo();

                    // Only exactly 1 seizes. Any other value, including 0 or 2, releases.
                    if (Units == 1)
                    {
                        e.AddContainer(r.Seize, -1);
                    }
                    else
                    {
                        e.RemoveContainer(r.Seize);
                    }

                }
                return true;
            }

            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            if (!_Applied)
            {
                return true;
            }

            Resource r = rt.State.Resources[Resource];
            Entity e = rt.State.Entities[Entity];

            if (Units == 1)
            {
                e.RemoveContainer(r.Seize);
            }
            else
            {
                e.AddContainer(r.Seize, -1);
            }

            // Move info is restored after the container change, mirroring the order in Do.
            e.SetMoveInfo(_oldMoveInfo);

            return true;
        }
    }

}
