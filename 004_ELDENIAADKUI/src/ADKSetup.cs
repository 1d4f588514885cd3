using System;
using System.IO;
using ELDENIA.ADK.UI;

namespace ELDENIA
{
	/// <summary>
	/// The folders the set-up gives the application: the common (all users) data folder that holds
	/// Registry.erc and registration.log, and the user's data folder. The environment variables
	/// ADK_COMMON_APPDATA and ADK_APPDATA set them elsewhere; each folder is created on first use.
	/// </summary>
	public class ADKSetup
	{
		private static ProductVersionInfo m_productInfo;

		/// <summary>
		/// The installed product's version and support information, read once.
		/// </summary>
		public static ProductVersionInfo ProductInfo
		{
			get
			{
				if (m_productInfo == null)
					m_productInfo = new ProductVersionInfo();
				return m_productInfo;
			}
		}

		public static string CommonApplicationDataFolder
		{
			get { return GetFolder("ADK_COMMON_APPDATA", Environment.SpecialFolder.CommonApplicationData); }
		}

		public static string ApplicationDataFolder
		{
			get { return GetFolder("ADK_APPDATA", Environment.SpecialFolder.ApplicationData); }
		}

		private static string GetFolder(string variable, Environment.SpecialFolder folder)
		{
			string path = Environment.GetEnvironmentVariable(variable);
			if (path == null || path == "")
				path = Path.Combine(Environment.GetFolderPath(folder), GeneralProperties.Instance.ProductName);
			Directory.CreateDirectory(path);
			return path;
		}
	}
}
