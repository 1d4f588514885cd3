/*
 * Label is a scalable scene element that reports SubClass "Label" and stores a Text string in
 * property slot 7. As with the other design types, its property table is built once in the static
 * constructor from IdPrefix.
 */
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    public class Label : ScalableSceneElement, ILabel
    {
        public const string IdPrefix = "42";

        // Static list of supported properties
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo { get { return m_TypeProperties; } }

        static Label()
        {
            m_TypeProperties = GetTypeProperties(typeof(Label), IdPrefix);
        }

        protected override TypePropertiesArray TypeProperties { get { return m_TypeProperties; } }

        protected override string ClassID { get { return IdPrefix; } }

        public override string SubClass { get { return "Label"; } }



        [DataProperty(7)]
        public string Text
        {
            get { return (string)Properties[7]; }
            set { SetProperty(7, value); }
        }
    }
}
