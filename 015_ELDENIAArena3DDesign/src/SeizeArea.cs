/*
 * SeizeArea is a HoldingArea with its own property table, built once from IdPrefix, and SubClass
 * "SeizeArea".
 */
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    public class SeizeArea : HoldingArea
    {
        public const string IdPrefix = "2F";

        // Static list of supported properties
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo { get { return m_TypeProperties; } }

        static SeizeArea()
        {
            m_TypeProperties = GetTypeProperties(typeof(SeizeArea), IdPrefix);
        }

        protected override TypePropertiesArray TypeProperties { get { return m_TypeProperties; } }

        protected override string ClassID { get { return IdPrefix; } }

        public override string SubClass { get { return "SeizeArea"; } }

        /// <summary>
        /// The override only declares a different default value; reads and writes go straight to
        /// the base Color.
        /// </summary>
        [DefaultValue(-16777216)]
        public override int Color
        {
            get
            {
                return base.Color;
            }
            set
            {
                base.Color = value;
            }
        }
    }
}
