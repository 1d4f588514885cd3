using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The resources service: the text tables that the packages register with
	/// [assembly: TextResources(table)], merged into one set of application strings (the first
	/// registered table wins on a duplicate key).
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
	public class ResourcesServiceProvider : IDisposable
	{
		private static ResourcesServiceProvider m_instance;
		private PGWResourceSet m_applicationResources;

		public ResourcesServiceProvider()
		{
			m_instance = this;
			List<Stream> streams = new List<Stream>();
			if (CServiceManager.IsInitialized && CServiceManager.Instance.ServiceWrappers.Contains("CRegistryServiceProvider"))
			{
				CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
				foreach (CRegistryNode node in rsp.SelectNodes("//applicationPackages/package/resources/textResource"))
				{
					try
					{
						Assembly assembly = ReflectionHelper.ProbeAssembly(node.Attributes["assembly"]);
						Stream stream = assembly.GetManifestResourceStream(node.Attributes["table"] + ".resources");
						if (stream != null)
							streams.Add(stream);
					}
					catch (Exception ex)
					{
						CReports.ReportError(ex);
					}
				}
			}
			m_applicationResources = streams.Count > 0 ? new PGWResourceSet(streams.ToArray()) : new PGWResourceSet();
		}

		public static ResourcesServiceProvider Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// The strings of all registered text tables.
		/// </summary>
		public System.Resources.ResourceSet ApplicationResources
		{
			get { return m_applicationResources; }
		}

		/// <summary>
		/// A string of the registered text tables, or null.
		/// </summary>
		public string GetPackageString(string name)
		{
			return m_applicationResources.GetString(name);
		}

		public void Dispose()
		{
			m_applicationResources.Dispose();
			if (m_instance == this)
				m_instance = null;
		}
	}
}
