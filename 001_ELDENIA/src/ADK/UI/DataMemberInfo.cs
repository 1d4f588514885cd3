using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// The data object that a business class is built over: a document member or a virtual data class.
    /// </summary>
    public class DataMemberInfo
    {
        private object m_data;

        public DataMemberInfo(object data)
        {
            m_data = data;
        }

        public object Data
        {
            get { return m_data; }
        }
    }
}
