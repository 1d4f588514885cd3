using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The properties of a control in a layout panel: what the property grid shows for it, and the
    /// text (its property bag) that the layout stores for it.
    /// </summary>
    public abstract class LayoutControlProperties
    {
        private LayoutControl m_parent;

        protected LayoutControlProperties(LayoutControl parent)
        {
            m_parent = parent;
        }

        [Browsable(false)]
        public LayoutControl Parent
        {
            get { return m_parent; }
        }

        public virtual string Name
        {
            get { return m_parent.DisplayName; }
            set { m_parent.DisplayName = value; }
        }

        [Browsable(false)]
        public virtual string HelpTopic
        {
            get { return null; }
        }

        public abstract string GetControlProperties();

        public abstract void SetControlProperties(string layout);
    }
}
