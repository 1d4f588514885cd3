using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The kind of control a layout panel asks its editor to create (the toolbox type name) and the
    /// data that came with it (e.g. a camera ID).
    /// </summary>
    public class LayoutControlType
    {
        private string m_type;
        private object m_data;

        public LayoutControlType(string type, object data)
        {
            m_type = type;
            m_data = data;
        }

        public string Type
        {
            get { return m_type; }
        }

        public object Data
        {
            get { return m_data; }
        }
    }
}
