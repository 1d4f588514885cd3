/*
 * Replays a recorded event that sets an entity's value picture and entity type, creating the
 * entity when the state does not hold it yet, and can reverse the change. Parse reads the value
 * and, for newer files, the entity type. Do saves the entity's previous value and type before
 * applying the lookups, and Undo writes those saved values back.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class SetAttributeEvent : EntityEvent
    {
        #region Class constants
        public const int Type = 1;
        #endregion

        private Int32 _Value;
        private Int32 _EntityType;

        private String _oldValue;
        private String _oldEntityType;

        #region Constructors

        public SetAttributeEvent(PbkFile file, Int32 docVersion) : base(file, docVersion)
        { }

        public SetAttributeEvent(Int32 entity, Int32 value, Int32 entityType) : base(entity)
        { _Value = value; _EntityType = entityType; }

        #endregion

        #region Properties

        public Int32 Value { get { return _Value; } }
        public Int32 EntityType { get { return _EntityType; } }
        public override string Name { get { return "SetAttribute"; } }

        #endregion

        protected override void Parse(PbkFile file, Int32 docVersion)
        {
            base.Parse(file, docVersion);
            _Value = file.ReadInt();
            // Files older than the entity-type version carry no entity-type field, so the type
            // stays 0, which Do treats as no change.
            _EntityType = 0;
            if (docVersion >= PBFReader.PBF_VERSION_ADDEDENTITYTYPE) _EntityType = file.ReadInt();
        }

        public override String ToString()
        {
            return String.Format("{0}, Value={1}, EntityType={2}", base.ToString(), _Value, _EntityType);
        }

        protected override bool Do(IRuntime rt)
        {
            if (rt.State.Entities.ContainsKey(Entity))
            {
                Entity e = rt.State.Entities[Entity];
                _oldValue = e.Value;
                _oldEntityType = e.EntityType;
                // A zero number means leave unchanged: with Value 0 and EntityType 5, only the
                // type is replaced, looked up as entry 5 of EntityTypes.
                if (Value != 0)
                {
                    e.SetValue(rt.State.Pictures[Value], InitEvent);
                }
                if (EntityType != 0)
                {
                    e.SetEntityType(rt.State.EntityTypes[EntityType], InitEvent);
                }
            }
            else
            {
                // An unknown entity number gets a fresh entity stored under that number, so the
                // saved old value and type are whatever the new Entity starts with.
                Entity entity = new Entity(null, null);
                rt.State.Entities.Add(Entity, entity);

                _oldValue = entity.Value;
                _oldEntityType = entity.EntityType;
                if (Value != 0)
                {
                    entity.SetValue(rt.State.Pictures[Value], InitEvent);
                }
                if (EntityType != 0)
                {
                    entity.SetEntityType(rt.State.EntityTypes[EntityType], InitEvent);
                }
            }

            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Writes back both saved settings, including any that Do left untouched because their
            // number was 0.
            Entity e = rt.State.Entities[Entity];
            e.SetValue(_oldValue, InitEvent);
            e.SetEntityType(_oldEntityType, InitEvent);
            return true;
        }
    }
}
