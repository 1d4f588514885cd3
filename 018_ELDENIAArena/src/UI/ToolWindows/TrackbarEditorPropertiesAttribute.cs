using System;

namespace ELDENIA.Arena.UI.ToolWindows
{
    /// <summary>
    /// The range of the trackbar that a TrackbarEditor shows for a property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class TrackbarEditorPropertiesAttribute : Attribute
    {
        private int m_minimum;
        private int m_maximum;

        public TrackbarEditorPropertiesAttribute(int minimum, int maximum)
        {
            m_minimum = minimum;
            m_maximum = maximum;
        }

        public int Minimum
        {
            get { return m_minimum; }
        }

        public int Maximum
        {
            get { return m_maximum; }
        }
    }
}
