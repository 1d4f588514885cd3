using System;
using System.Collections.Generic;
using System.Xml;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// The application registry: the plug-in registry document of the packages, read through XPath.
	/// XPathRegistry is the fast read-only form, XDocRegistry the editable form that registration
	/// writes and saves.
	/// </summary>
	public abstract class Registry : IDisposable
	{
		/// <summary>
		/// The stream the registry file is loaded from and saved to, in its storage format.
		/// </summary>
		protected RegistryStream m_regStream = new RegistryStream();

		public abstract CRegistryNode SelectSingleNode(string XPath);

		public abstract IEnumerable<CRegistryNode> SelectNodes(string XPath);

		public abstract XmlDocument RegistryDocument { get; }

		public abstract void Save(string fileName);

		/// <summary>
		/// Closes the registry stream; the loaded document stays readable.
		/// </summary>
		protected void CloseRegistryStream()
		{
			if (m_regStream != null)
				m_regStream.Dispose();
		}

		public void Dispose()
		{
			CloseRegistryStream();
		}
	}
}
