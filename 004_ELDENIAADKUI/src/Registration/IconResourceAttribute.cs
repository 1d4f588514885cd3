using System;

namespace ELDENIA.ADK.UI.Registration
{
    /// <summary>
    /// This attribute defines the assembly resource id of an icon and an id such that
    /// the icon may be later referenced by id. the type of icon can be used to deperate
    /// between flavors of an icon 
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class IconResourceAttribute : Attribute
    {
        private readonly string m_resID;
        private readonly string m_ID;
        private readonly IconType m_type;

        public IconResourceAttribute(string resId, string ID)
        {
            m_resID = resId;
            m_ID = ID;
            // Without an explicit type, the icon is taken as the 16-pixel flavor.
            m_type = IconType.Icon16;
        }


        public IconResourceAttribute(string resId, string ID, IconType type)
        {
            m_resID = resId;
            m_ID = ID;
            m_type = type;
        }

        public string ResourceID { get { return m_resID; } }
        public string ID { get { return m_ID; } }
        public IconType Type { get { return m_type; } }
    }
}
