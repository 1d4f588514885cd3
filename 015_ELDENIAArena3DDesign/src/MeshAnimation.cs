/*
 * Holds the playback settings of a mesh animation as numbered properties: a frame range, looping,
 * sync and speed. IsLoop defaults to true and Speed to 1. Each getter casts the stored object
 * directly, so each slot must hold a value of the matching type.
 */
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    public class MeshAnimation : DSBase
    {
        public const string IdPrefix = "4A";

        // Static list of supported properties
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo { get { return m_TypeProperties; } }
       

        static MeshAnimation()
        {
            m_TypeProperties = GetTypeProperties(typeof(MeshAnimation), IdPrefix);
        }

        protected override TypePropertiesArray TypeProperties { get { return m_TypeProperties; } }

        protected override string ClassID { get { return IdPrefix; } }

        /// <summary>
        /// The slots do not follow frame order: EndFrame is slot 3 and StartFrame is slot 7.
        /// Nothing here checks that StartFrame is no greater than EndFrame.
        /// </summary>
        [DataProperty(3)]
        public int EndFrame
        {
            get { return (int)Properties[3]; }
            set { SetProperty(3, value); }
        }
        [DefaultValue(true)]
        [DataProperty(4)]
        public bool IsLoop
        {
            get { return (bool)Properties[4]; }
            set { SetProperty(4, value); }
        }

        [DataProperty(5)]
        public bool IsSync
        {
            get { return (bool)Properties[5]; }
            set { SetProperty(5, value); }
        }
 
        [DefaultValue(1)]
        [DataProperty(6)]
        public int Speed
        {
            get { return (int)Properties[6]; }
            set { SetProperty(6, value); }
        }
        
        [DataProperty(7)]
        public int  StartFrame
        {
            get { return (int)Properties[7]; }
            set { SetProperty(7, value); }
        }
    }
}
