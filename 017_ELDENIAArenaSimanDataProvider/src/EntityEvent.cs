namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Base for the events related to an entity
    /// </summary>
    public abstract class EntityEvent : SmEvent
    {
        private int _Entity;

        /// <summary>
        /// Create a new object from <see cref="EntityEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="file">File from where the event will be read</param>
        /// <param name="docVersion">Version from the PBK file</param>
        protected EntityEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Create a new object from <see cref="EntityEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="entity">ID from the entity related to the event</param>
        protected EntityEvent(int entity)
        {
            // Builds the event from values instead of from a file, so Parse is never run for it.
            _Entity = entity;
        }

        /// <summary>
        /// ID from the entity related to the event
        /// </summary>
        public int Entity
        {
            get { return _Entity; }
        }

        /// <summary>
        /// Reads only the entity ID. Derived events call this first, so in the PBK stream the ID
        /// comes before their own fields.
        /// </summary>
        protected override void Parse(PbkFile file, int docVersion)
        {
            _Entity = file.ReadInt();
        }

        public override string ToString()
        {
            return string.Format("Entity={0}", _Entity);
        }
    }
}
