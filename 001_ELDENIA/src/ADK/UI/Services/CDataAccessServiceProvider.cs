using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The data access service: the ports of the loaded document and of the integration level,
	/// and the business objects of data objects, made from the business class and property
	/// wrapper class that the packages register for each data class ([BusinessClass],
	/// [PropertyWrapperClass]).
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider", "CStateServiceProvider" })]
	public class CDataAccessServiceProvider : IDisposable
	{
		private static CDataAccessServiceProvider m_instance;

		private DataAccessPort m_documentPort = new DataAccessPort();
		private IntegrationDataAccessPort m_integrationPort = new IntegrationDataAccessPort();

		public CDataAccessServiceProvider()
		{
			m_instance = this;
		}

		public static CDataAccessServiceProvider Instance
		{
			get { return m_instance; }
		}

		public DataAccessPort DocumentPort
		{
			get { return m_documentPort; }
		}

		public IntegrationDataAccessPort IntegrationPort
		{
			get { return m_integrationPort; }
		}

		private CRegistryNode GetDataClassNode(Type dataType)
		{
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
			// The data class or its nearest base class that is registered.
			for (Type t = dataType; t != null; t = t.BaseType)
				foreach (CRegistryNode node in rsp.SelectNodes("//dataClass[@name='" + t.FullName + "']"))
					return node;
			return null;
		}

		/// <summary>
		/// The business object of a data object: an instance of the business class registered for
		/// its data class, made with the data object (in a DataMemberInfo where it has no constructor for the data class); null when none is registered.
		/// </summary>
		public BCObjectBase CreateBusinessClass(object data)
		{
			if (data == null)
				return null;
			if (data is BCObjectBase)
				return (BCObjectBase)data;
			CRegistryNode node = GetDataClassNode(data.GetType());
			if (node == null || string.IsNullOrEmpty(node.Attributes["BusinessClass"]))
				return null;
			Type type = ReflectionHelper.GetTypeFromAssembly(node.Attributes["BusinessClassAssembly"], node.Attributes["BusinessClass"]);
			if (type.GetConstructor(new Type[] { data.GetType() }) == null)
				data = new DataMemberInfo(data);
			return (BCObjectBase)Activator.CreateInstance(type, new object[] { data });
		}

		/// <summary>
		/// The property editor of a business object: the property wrapper class registered for its
		/// data class, made with the business object (and not read-only, as the wrappers take it);
		/// null when none is registered.
		/// </summary>
		public IPropertyEditor CreatePropertyEditor(BCBase bc)
		{
			object data = bc.UnderlyingData;
			CRegistryNode node = data == null ? null : GetDataClassNode(data.GetType());
			if (node == null || node.Attributes["propertyWrapperClass"] == null)
				return null;
			Type type = ReflectionHelper.GetTypeFromAssembly(node.Attributes["propertyWrapperAssembly"], node.Attributes["propertyWrapperClass"]);
			return (IPropertyEditor)Activator.CreateInstance(type, new object[] { bc, false });
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
