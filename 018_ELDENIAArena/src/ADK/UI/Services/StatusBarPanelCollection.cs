using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// The named panels of the status bar; a name asked for the first time gets a new panel at the
    /// end of the bar.
    /// </summary>
    public class StatusBarPanelCollection
    {
        private StatusBarServiceProvider m_owner;
        private Dictionary<string, StatusBarPanel> m_panels = new Dictionary<string, StatusBarPanel>();

        internal StatusBarPanelCollection(StatusBarServiceProvider owner)
        {
            m_owner = owner;
        }

        public StatusBarPanel this[string name]
        {
            get
            {
                StatusBarPanel panel;
                if (!m_panels.TryGetValue(name, out panel))
                {
                    panel = new StatusBarPanel();
                    panel.Name = name;
                    panel.AutoSize = StatusBarPanelAutoSize.Contents;
                    StatusBar bar = m_owner.StatusBar;
                    if (bar != null)
                        bar.Panels.Add(panel);
                    m_panels[name] = panel;
                }
                return panel;
            }
        }
    }
}
