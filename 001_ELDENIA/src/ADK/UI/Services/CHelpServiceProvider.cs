using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The help service: opens a topic of the help file that the application package names.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
	public class CHelpServiceProvider : IDisposable
	{
		private static CHelpServiceProvider m_instance;

		public CHelpServiceProvider()
		{
			m_instance = this;
		}

		public static CHelpServiceProvider Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// The application's help file (the registry's help node), or null.
		/// </summary>
		public string HelpFile
		{
			get
			{
				CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
				foreach (CRegistryNode node in rsp.SelectNodes("//help[@helpFile]"))
					return node.Attributes["helpFile"];
				return null;
			}
		}

		/// <summary>
		/// Shows topic in the help file; reports when no help file is registered. True when the
		/// help was shown.
		/// </summary>
		public bool OpenContextHelp(string topic)
		{
			string helpFile = HelpFile;
			if (helpFile == null)
			{
				CReports.ReportInfo("No help file is registered for topic '" + topic + "'.", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return false;
			}
			Help.ShowHelp(CServiceManager.Instance.Parent, helpFile, HelpNavigator.Topic, topic);
			return true;
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
