/*
 * Gives the application's current mode, which is found once in the registry and then kept.
 * CurrentMode asks CRegistryServiceProvider for the first mode node whose isDefault is "True" and
 * wraps that node's id and name.
 */
using System;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// The application's current mode: the registered default mode ("modes/mode[@isDefault]"), or an
    /// unnamed default mode when no package registers one.
    /// </summary>
    [ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
    public class ModeServiceProvider : IDisposable
    {
        private static ModeServiceProvider m_instance;
        private ApplicationMode m_currentMode;

        public ModeServiceProvider()
        {
            m_instance = this;
        }

        // Instance is null until a ModeServiceProvider has been constructed, because this getter
        // creates none on its own.
        public static ModeServiceProvider Instance
        {
            get { return m_instance; }
        }

        public ApplicationMode CurrentMode
        {
            get
            {
                // The mode is looked up on the first read only, so a default mode registered later
                // is not seen by this provider.
                if (m_currentMode == null)
                    m_currentMode = FindDefaultMode();
                return m_currentMode;
            }
        }

        private static ApplicationMode FindDefaultMode()
        {
            CRegistryServiceProvider rsp = CServiceManager.Instance == null ? null :
                CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)] as CRegistryServiceProvider;
            if (rsp != null)
            {
                foreach (CRegistryNode node in rsp.SelectNodes("//mode[@isDefault='True']"))
                    return new ApplicationMode(node.Attributes["id"], node.Attributes["name"], true);
            }
            // With no service manager, no registry service or no default mode node, an empty ID
            // and name stand for the default mode.
            return new ApplicationMode(string.Empty, string.Empty, true);
        }

        public void Dispose()
        {
            if (m_instance == this)
                m_instance = null;
        }
    }
}
