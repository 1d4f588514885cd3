/*
 * Gives access to the status bar of the shell window. The first panel shows the application's
 * state, "Ready" or "Working...", and StatusBarPanels hands out further named panels. The bar is
 * found anew on each use through CServiceManager's parent window, so calls made before the shell
 * exists go to a panel that is not on any bar.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// The panels of the main window's status bar: the application panel (its first panel) and the
    /// panels packages ask for by name, added on first use.
    /// </summary>
    [ServiceProvider(ServiceStartup.Auto)]
    public class StatusBarServiceProvider : IDisposable
    {
        public const string READY_TEXT = "Ready";
        public const string BUSY_TEXT = "Working...";

        private static StatusBarServiceProvider m_instance;
        private StatusBarPanelCollection m_panels;
        private StatusBarPanel m_fallbackPanel = new StatusBarPanel();
        /// <summary>
        /// Depth of nested BeginBusyStatus calls; the busy text stays until the count drops back to
        /// zero.
        /// </summary>
        private int m_busyCount;

        public StatusBarServiceProvider()
        {
            m_instance = this;
            m_panels = new StatusBarPanelCollection(this);
        }

        public static StatusBarServiceProvider Instance
        {
            get { return m_instance; }
        }

        internal StatusBar StatusBar
        {
            get
            {
                ShellForm shell = CServiceManager.Instance == null ? null : CServiceManager.Instance.Parent as ShellForm;
                return shell == null ? null : shell.StatusBar;
            }
        }

        public StatusBarPanel ApplicationPanel
        {
            get
            {
                StatusBar bar = StatusBar;
                return bar != null && bar.Panels.Count > 0 ? bar.Panels[0] : m_fallbackPanel;
            }
        }

        public StatusBarPanelCollection StatusBarPanels
        {
            get { return m_panels; }
        }

        public void ResetApplication()
        {
            ApplicationPanel.Text = READY_TEXT;
        }

        /// <summary>
        /// Shows the busy text until the matching EndBusyStatus.
        /// </summary>
        public void BeginBusyStatus()
        {
            // Example: Begin, Begin, End leaves the count at 1 with the busy text shown; the
            // second End brings it to 0 and shows Ready.
            if (m_busyCount++ == 0)
                ApplicationPanel.Text = BUSY_TEXT;
        }

        public void EndBusyStatus()
        {
            // An End without a matching Begin leaves the count at zero and changes nothing.
            if (m_busyCount > 0 && --m_busyCount == 0)
                ResetApplication();
        }

        public void Dispose()
        {
            if (m_instance == this)
                m_instance = null;
        }
    }
}
