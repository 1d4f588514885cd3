/*
 * Entity is an Animation that carries a value string and an entity-type string. Its setters report
 * each change through OnObjectChanged, passing a code and the old value, unless the internal
 * initialization path suppresses the report.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public class Entity : Animation
    {
        /// <summary>
        /// When initEvent is true the value is stored silently. Only code in this assembly can take
        /// that path, while the public setter always passes false.
        /// </summary>
        internal void SetValue(string value, bool initEvent)
        {
            string oldValue = _Value;
            _Value = value;
            if (!initEvent)
                OnObjectChanged(256, oldValue);
        }

        private string _Value;
        /// <summary>
        /// get or set name (value) of entity
        /// </summary>
        public string Value
        {
            get { return _Value; }
            set { SetValue(value, false); }
        }

        /// <summary>
        /// Works like SetValue but reports code 258, where SetValue reports 256.
        /// </summary>
        internal void SetEntityType(string value, bool initEvent)
        {
            string oldValue = _EntityType;
            _EntityType = value;
            if (!initEvent)
                OnObjectChanged(258, oldValue);
        }

        private string _EntityType;
        /// <summary>
        /// get or set entity type of entity
        /// </summary>
        public string EntityType
        {
            get { return _EntityType; }
            set { SetEntityType(value, false); }
        }

        /// <summary>
        /// Sets the fields directly, so construction raises no change notification.
        /// </summary>
        public Entity(string value, string entityType)
        {
            _Value = value;
            _EntityType = entityType;
        }

        public override string ToString()
        {
            // Number comes from the base class. For example, Value "Part" and Number 7 give "Part
            // (#7)".
            return this.Value + " (#" + this.Number.ToString() + ")";
        }
    }
}
