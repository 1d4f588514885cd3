using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The registry service: the application registry file (RegistryFile.Path), loaded once when the
	/// service starts, and queried by XPath.
	/// </summary>
	public class CRegistryServiceProvider : IDisposable
	{
		private Registry m_registry;

		public CRegistryServiceProvider()
		{
			m_registry = new XPathRegistry(RegistryFile.Path, RegistryFile.Format);
		}

		public IEnumerable<CRegistryNode> SelectNodes(string XPath)
		{
			return m_registry.SelectNodes(XPath);
		}

		public CRegistryNode SelectSingleNode(string XPath)
		{
			return m_registry.SelectSingleNode(XPath);
		}

		public void Dispose()
		{
			m_registry.Dispose();
		}
	}
}
