/*
 * Replays one playback event that gives a target entity the Value and EntityType of a source
 * entity. Parse reads the source and target numbers from the playback file. Do copies both values
 * onto the target and saves what they replace. Undo puts the saved values back, or removes the
 * target if Do created it. Undo relies on fields set by Do, so it has to follow a Do on the same
 * instance.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The picture and entity type of one entity copied to another (a duplicate of an entity).
    /// </summary>
    public class CopyPictEvent : SmEvent
    {
        public const int Type = 29;

        private int _OldEntity;
        private int _NewEntity;

        /// <summary>
        /// Set by Do and read by Undo: whether the target was created, and the target's Value and
        /// EntityType before the copy.
        /// </summary>
        private bool _created;
        private string _oldValue;
        private string _oldEntityType;

        public CopyPictEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
        }

        public CopyPictEvent(int oldEntity, int newEntity)
        {
            _OldEntity = oldEntity;
            _NewEntity = newEntity;
        }

        public int OldEntity
        {
            get { return _OldEntity; }
        }

        public int NewEntity
        {
            get { return _NewEntity; }
        }

        public override string Name
        {
            get { return "CopyPicture"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            _OldEntity = file.ReadInt();
            _NewEntity = file.ReadInt();
        }

        public override string ToString()
        {
            return string.Format("OldEntity={0}, NewEntity={1}", _OldEntity, _NewEntity);
        }

        protected override bool Do(IRuntime rt)
        {
            // An unknown source entity leaves nothing to copy, so Do reports false and leaves the
            // target untouched.
            if (!rt.State.Entities.ContainsKey(OldEntity))
                return false;

            Entity source = rt.State.Entities[OldEntity];
            // Like SetAttribute, an unknown target entity is created and registered first.
            _created = !rt.State.Entities.ContainsKey(NewEntity);
            if (_created)
                rt.State.Entities.Add(NewEntity, new Entity(null, null));

            Entity target = rt.State.Entities[NewEntity];
            _oldValue = target.Value;
            _oldEntityType = target.EntityType;
            target.SetValue(source.Value, InitEvent);
            target.SetEntityType(source.EntityType, InitEvent);
            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            // A target that Do created is removed outright instead of restored, and the result of
            // Remove becomes the result of Undo.
            if (_created)
                return rt.State.Entities.Remove(NewEntity);

            Entity target = rt.State.Entities[NewEntity];
            target.SetValue(_oldValue, InitEvent);
            target.SetEntityType(_oldEntityType, InitEvent);
            return true;
        }
    }
}
