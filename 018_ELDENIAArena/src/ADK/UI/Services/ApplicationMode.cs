using System;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// A mode that a package registers ([Mode]): its ID, name and whether it is the default mode.
    /// </summary>
    public class ApplicationMode
    {
        private string m_id;
        private string m_name;
        private bool m_default;

        public ApplicationMode(string id, string name, bool isDefault)
        {
            m_id = id;
            m_name = name;
            m_default = isDefault;
        }

        public string ID
        {
            get { return m_id; }
        }

        public string Name
        {
            get { return m_name; }
        }

        public bool Default
        {
            get { return m_default; }
        }
    }
}
