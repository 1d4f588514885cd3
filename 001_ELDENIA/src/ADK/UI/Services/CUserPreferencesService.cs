using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The user preferences service: option values by path ("Environment/Settings/..."), read
	/// from UserPreferences.xml in the user's application data folder, else from the default
	/// file beside the assembly; item elements carry path, type and value.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto)]
	public class CUserPreferencesService : IDisposable
	{
		public const string FILE_NAME = "UserPreferences.xml";

		private static CUserPreferencesService m_instance;
		private Dictionary<string, object> m_items = new Dictionary<string, object>();

		public CUserPreferencesService()
		{
			m_instance = this;
			string userFile = Path.Combine(ADKSetup.ApplicationDataFolder, FILE_NAME);
			string defaultFile = Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), FILE_NAME);
			Load(File.Exists(userFile) ? userFile : defaultFile);
		}

		public static CUserPreferencesService Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// Reads the items of a preferences file (none if it does not exist).
		/// </summary>
		public void Load(string fileName)
		{
			if (!File.Exists(fileName))
				return;
			XmlDocument doc = new XmlDocument();
			doc.Load(fileName);
			foreach (XmlElement item in doc.SelectNodes("//item"))
			{
				Type type = Type.GetType(item.GetAttribute("type"), true);
				m_items[item.GetAttribute("path")] = Convert.ChangeType(item.GetAttribute("value"), type, System.Globalization.CultureInfo.InvariantCulture);
			}
		}

		/// <summary>
		/// The value of an option; null when it is not set.
		/// </summary>
		public object GetOptionItem(string path)
		{
			object value;
			return m_items.TryGetValue(path, out value) ? value : null;
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
