/*
 * Keeps per-user settings as XML in one file, by default LocalSettings.xml in an ELDENIA folder
 * under the local application data folder. The file is read once, on the first access to Document,
 * and is held in memory after that. GetLocalSettings reads from that copy, and SetLocalSettingsXml
 * changes it and then writes the whole document back. Instance creates a provider with the default
 * path when none exists.
 */
using System;
using System.IO;
using System.Xml;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// Settings of this user on this machine, kept in LocalSettings.xml under the local application
    /// data folder: one element a setting, &lt;section&gt;&lt;setting id="..."&gt;inner xml&lt;/setting&gt;&lt;/section&gt;.
    /// </summary>
    [ServiceProvider(ServiceStartup.Auto)]
    public class LocalSettingsServiceProvider : IDisposable
    {
        /// <summary>
        /// Set by each constructor, so the provider built last is the one Instance returns.
        /// </summary>
        private static LocalSettingsServiceProvider m_instance;
        private string m_path;
        private XmlDocument m_document;

        public LocalSettingsServiceProvider()
            : this(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ELDENIA"), "LocalSettings.xml"))
        {
        }

        public LocalSettingsServiceProvider(string path)
        {
            m_path = path;
            m_instance = this;
        }

        public static LocalSettingsServiceProvider Instance
        {
            get
            {
                if (m_instance == null)
                    new LocalSettingsServiceProvider();
                return m_instance;
            }
        }

        private XmlDocument Document
        {
            get
            {
                if (m_document == null)
                {
                    m_document = new XmlDocument();
                    // A missing file is not an error: an empty LocalSettings root is made in
                    // memory, and the file is first written by SetLocalSettingsXml.
                    if (File.Exists(m_path))
                        m_document.Load(m_path);
                    else
                        m_document.AppendChild(m_document.CreateElement("LocalSettings"));
                }
                return m_document;
            }
        }

        /// <summary>
        /// The element of the setting; null when it was never set.
        /// </summary>
        public XmlNode GetLocalSettings(string section, string id)
        {
            // Section and id go into the XPath as they are: ("Grid", "size") gives
            // "Grid/setting[@id='size']", relative to the root element.
            return Document.DocumentElement.SelectSingleNode(section + "/setting[@id='" + id + "']");
        }

        /// <summary>
        /// Replaces the content of the setting by innerXml and saves the file.
        /// </summary>
        public void SetLocalSettingsXml(string section, string id, string innerXml)
        {
            XmlElement root = Document.DocumentElement;
            XmlNode sectionNode = root.SelectSingleNode(section);
            if (sectionNode == null)
                sectionNode = root.AppendChild(Document.CreateElement(section));
            XmlElement setting = (XmlElement)GetLocalSettings(section, id);
            if (setting == null)
            {
                setting = Document.CreateElement("setting");
                setting.SetAttribute("id", id);
                sectionNode.AppendChild(setting);
            }
            setting.InnerXml = innerXml;
            // The ELDENIA folder may not exist yet on the first save, so it is created before Save
            // to keep the save from failing.
            Directory.CreateDirectory(Path.GetDirectoryName(m_path));
            Document.Save(m_path);
        }

        public void Dispose()
        {
            if (m_instance == this)
                m_instance = null;
        }
    }
}
