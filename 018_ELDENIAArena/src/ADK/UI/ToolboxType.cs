using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// What a toolbox item stands for when it is dragged into an editor: a type name the editor
    /// understands, the default size of what it creates, and optional data (e.g. a camera ID).
    /// </summary>
    [Serializable]
    public class ToolboxType
    {
        private string m_type;
        private int m_width;
        private int m_height;
        private object m_data;

        public ToolboxType(string type, int width, int height)
            : this(type, width, height, null)
        {
        }

        public ToolboxType(string type, int width, int height, object data)
        {
            m_type = type;
            m_width = width;
            m_height = height;
            m_data = data;
        }

        public string Type
        {
            get { return m_type; }
        }

        public int Width
        {
            get { return m_width; }
        }

        public int Height
        {
            get { return m_height; }
        }

        public object Data
        {
            get { return m_data; }
        }
    }
}
