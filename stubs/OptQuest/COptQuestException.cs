// Stand-in for the optimization engine's exception (com.qualavan.optquest): an error code and its description.
using System;

namespace com.qualavan.optquest
{
    public class COptQuestException : Exception
    {
        private readonly int m_code;
        private readonly string m_description;

        public COptQuestException(int code, string description) : base(description)
        {
            m_code = code;
            m_description = description;
        }

        public int ErrorCode { get { return m_code; } }
        public string Description { get { return m_description; } }
    }
}
