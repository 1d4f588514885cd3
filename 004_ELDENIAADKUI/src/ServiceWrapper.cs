using System;
using System.Collections;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Wraps one service provider of a package: where its class is, how it starts, what it depends
	/// on, and the running instance once started.
	/// </summary>
	public class ServiceWrapper : IServiceWrapper
	{
		private string m_filename;
		private string m_classname;
		private Type m_type;
		private ServiceStartup m_startup;
		private string[] m_dependencies;
		private string m_packageId;
		private bool m_debug;
		private IDisposable m_service;
		private string m_startupTime = "";
		// Taken while the manager is initialized: its Dispose clears the flag before it stops the services.
		private ServiceWrapperDictionary m_wrappers = CServiceManager.IsInitialized ? CServiceManager.Instance.ServiceWrappers : null;

		public event ServiceEventHandler ServiceUpdate;

		public ServiceWrapper(string fileName, Type type, ServiceStartup startup, string[] dependencies, string packageId, bool debug)
			: this(fileName, type.FullName, startup, dependencies, packageId, debug)
		{
			m_type = type;
		}

		public ServiceWrapper(string fileName, string className, ServiceStartup startup, string[] dependencies, string packageId, bool debug)
		{
			m_filename = fileName;
			m_classname = className;
			m_startup = startup;
			m_dependencies = dependencies != null ? dependencies : new string[0];
			m_packageId = packageId;
			m_debug = debug;
		}

		/// <summary>
		/// Creates the wrapper of a serviceProvider node (attributes id, startup, assembly, class,
		/// debug; dependency children). Returns null for any other node.
		/// </summary>
		public static ServiceWrapper FromRegistryNode(CRegistryNode node, string packageId)
		{
			if (node.Name != "serviceProvider")
				return null;

			ServiceStartup startup = (ServiceStartup)Enum.Parse(typeof(ServiceStartup), node.Attributes["startup"], true);
			string debug = node.Attributes["debug"];
			return new ServiceWrapper(node.Attributes["assembly"], node.Attributes["class"], startup,
				node.GetChildrenListValues("dependency"), packageId, debug != null && bool.Parse(debug));
		}

		public bool IsStarted
		{
			get { return m_service != null; }
		}

		public bool CanStartOnDemand()
		{
			return m_startup == ServiceStartup.OnDemand;
		}

		/// <summary>
		/// Starts the services this one depends on (those the service manager holds), then creates
		/// the service.
		/// </summary>
		public void StartService()
		{
			if (IsStarted)
				return;

			if (CServiceManager.IsInitialized)
				foreach (string id in m_dependencies)
					if (CServiceManager.Instance.ServiceWrappers.Contains(id))
						CServiceManager.Instance.ServiceWrappers[id].StartService();

			if (m_type == null)
				m_type = ReflectionHelper.GetTypeFromAssembly(m_filename, m_classname);
			m_service = (IDisposable)ReflectionHelper.CreateInstance(m_type, null);
			m_startupTime = DateTime.Now.ToString("HH:mm:ss.fff");
			OnServiceUpdate();
		}

		public bool IsServiceDependency(string id)
		{
			return Array.IndexOf(m_dependencies, id) >= 0;
		}

		/// <summary>
		/// The services of the service manager that depend on this one.
		/// </summary>
		public string[] GetDependents()
		{
			List<string> dependents = new List<string>();
			if (m_wrappers != null)
				foreach (DictionaryEntry entry in m_wrappers)
					if (((IServiceWrapper)entry.Value).IsServiceDependency(ID))
						dependents.Add((string)entry.Key);
			return dependents.ToArray();
		}

		public void StopService()
		{
			if (!IsStarted)
				return;

			IDisposable service = m_service;
			m_service = null;
			m_startupTime = "";
			service.Dispose();
			OnServiceUpdate();
		}

		public void Dispose()
		{
			StopService();
		}

		protected virtual void OnServiceUpdate()
		{
			if (ServiceUpdate != null)
				ServiceUpdate(this, new ServiceEventArgs(this));
		}

		public IDisposable Service
		{
			get { return m_service; }
		}

		/// <summary>
		/// The short class name (Type.Name), the id the registration gives the service.
		/// </summary>
		public string ID
		{
			get { return m_classname.Substring(Math.Max(m_classname.LastIndexOf('.'), m_classname.LastIndexOf('+')) + 1); }
		}

		public string FileName
		{
			get { return m_filename; }
		}

		public string ClassName
		{
			get { return m_classname; }
		}

		public string StartupTime
		{
			get { return m_startupTime; }
		}

		public ServiceState State
		{
			get { return IsStarted ? ServiceState.Started : ServiceState.Stopped; }
		}

		public ServiceStartup Startup
		{
			get { return m_startup; }
		}

		public string[] Dependencies
		{
			get { return m_dependencies; }
		}

		public string PackageId
		{
			get { return m_packageId; }
		}

		public bool Debug
		{
			get { return m_debug; }
		}
	}
}
