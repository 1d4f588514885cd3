using System;
using System.Collections;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Public class CServiceManager
	/// </summary>
	public class CServiceManager : MarshalByRefObject, IDisposable
	{
		/// <summary>
		/// Package ID used for the manager's own driver stages. With "preserve default" set,
		/// services of this package survive unloads.
		/// </summary>
		private const string m_defaultPackage = "Application";
		private System.Windows.Forms.Form m_parentForm;

        private ServiceWrapperDictionary m_servicewrappers;
        private ManagerDriverWrapperDictionary m_managerdrivers;

		private IExecutionDriver m_exeDriver;
		private StartQueue m_startqueue;
		
		private ServicesCollection m_services;

		ArrayList m_loadedPackages;

		/// <summary>
		/// The single instance is created eagerly, but it cannot be used until InitializeSingleton
		/// has run.
		/// </summary>
		private static readonly CServiceManager m_instance = new CServiceManager();
		/// <summary>
		/// Static flag shared by Instance and InitializeSingleton. Dispose resets it.
		/// </summary>
		private static bool m_startInit = false;


		/// <summary>
		/// Default Constructor
		/// </summary>
		protected CServiceManager()
		{
			m_parentForm = null;

            m_managerdrivers = new ManagerDriverWrapperDictionary();
            m_managerdrivers.Adding += new DictionaryChange(ManagerDrivers_Adding);
            m_managerdrivers.Removed += new DictionaryChange(ManagerDrivers_Removed);

            m_servicewrappers = new ServiceWrapperDictionary();
            m_servicewrappers.Adding += new DictionaryChange(ServiceWrappers_Adding);
            m_servicewrappers.Removed += new DictionaryChange(ServiceWrappers_Removed);

			// Both the collection and the start queue share the same wrapper dictionary, so they
			// see every add and remove.
			m_services = new ServicesCollection(m_servicewrappers);
			m_startqueue = new StartQueue(m_servicewrappers);

			m_loadedPackages = new ArrayList();
		}

		/// <summary>
		/// Dispose the ServiceManager and all classes it manages
		/// </summary>
		public void Dispose()
		{
			// The flag is cleared first, so Instance throws from this point on even while teardown
			// is still running.
			m_startInit = false;
			// A null package ID means nothing is preserved, so every service is unloaded, default
			// services included.
			Restart( null );
            StopManagerDrivers();
			// The execution driver is disposed last, after the services and drivers it loaded.
			m_exeDriver.Dispose();
		}

		/// <summary>
		/// This allows the object to live forever. For .Net remoting usage.
		/// </summary>
		/// <returns></returns>
		public override object InitializeLifetimeService() 
		{ 
			// A null lease keeps the remoted object alive for the lifetime of the process.
			return null; 
		}
		
		////////////////////////////////////////
		//
		// Static ServiceManager Methods
		//
		
		/// <summary>
		/// Public Singleton Static Instance Method
		/// </summary>
		public static CServiceManager Instance
		{
			get	
			{ 
				if(IsInitialized)
					return m_instance; 

				// Instance throws before initialization. The null return is never reached.
				ThrowNotInitialized();
				return null;
			}
		}

		/// <summary>
		/// Public Type Initialized Method
		/// </summary>
		public static bool IsInitialized
		{
			get	{ return m_startInit; }
		}

		/// <summary>
		/// Public Singleton Initialization Static Method
		/// </summary>
		public static CServiceManager InitializeSingleton( IExecutionDriver exeDriver )
		{
			// Initialization succeeds only once. A second call throws, although its message says
			// "not initialized".
			if(!IsInitialized)
			{
				// The flag is set before Initialize runs, so code that Initialize calls already
				// sees an initialized manager.
				m_startInit = true;
				m_instance.Initialize( exeDriver );
				return m_instance;
			}
			
			ThrowNotInitialized();
			return null;
		}

		////////////////////////////////////////
		//
		// CServiceManager Methods
		//
		
		private static void ThrowNotInitialized()
		{
			throw new System.ApplicationException("CServiceManager object not initialized.");
		}
		/// <summary>
		/// Protect Initialize Method
		/// </summary>
		/// <param name="exeDriver"></param>
		protected virtual void Initialize( IExecutionDriver exeDriver )
		{
			// Initialize always works on the static instance, not on "this".
			m_instance.m_exeDriver = exeDriver;

			if ( m_instance.m_exeDriver == null )
				throw new System.ApplicationException("Fatal exception. Execution driver cannot be null.");

            ((IExecutionDriver)m_instance.m_exeDriver).ReceiveManagerInfo(new ManagerInfo(m_instance));
			
            // Drivers are loaded and started inside initialization, so InitializeSingleton returns
            // only after they have started.
            LoadManagerDrivers();
		}

        protected void LoadManagerDrivers()
        {
			OnManagerStateUpdate( new ManagerStateEventArgs(ManagerStateInfo.LoadDrivers, m_defaultPackage) );
            
            // Load and Initialize Manager Drivers
			m_managerdrivers.AddRange(m_exeDriver.LoadManagerDrivers());

			OnManagerStateUpdate( new ManagerStateEventArgs(ManagerStateInfo.StartDrivers, m_defaultPackage));

            // Drivers start in dictionary index order.
            ExecuteManagerDrivers();

			OnManagerStateUpdate( new ManagerStateEventArgs(ManagerStateInfo.DoneDrivers, m_defaultPackage) );
        }

        protected void ExecuteManagerDrivers()
        {
			// Start Manager Drivers
            for (int i = 0; i < m_managerdrivers.Count; i++)
            {
				IManagerDriverWrapper wrapper = m_managerdrivers.GetByIndex(i);
                wrapper.StartDriver();
            }
        }

        protected void StopManagerDrivers()
        {
            // Stop Manager Drivers
            for (int i = m_managerdrivers.Count; i > 0; i--)
            {
				IManagerDriverWrapper wrapper = m_managerdrivers.GetByIndex(i-1);

				m_managerdrivers.Remove(wrapper);
			}
        }

        /// <summary>
        /// Public Read Only Default Package String
        /// </summary>
        public static string DefaultPackage
        {
            get { return CServiceManager.m_defaultPackage;  }
        }

        /// <summary>
        /// Public Read Only ServiceWrapperDictionary
        /// </summary>
        public ServiceWrapperDictionary ServiceWrappers
        {
            get { return m_servicewrappers; }
        }

        /// <summary>
        /// Public Read Only Services
        /// </summary>
        public ServicesCollection Services
        {
            get { return m_services; }
        }

		/// <summary>
		/// This function will load the Overview form
		/// </summary>
		public void ShowOverviewDialog()
		{
			Overview frm = new Overview( this );
			frm.ShowDialog();
		}

        protected void UnloadServices(IServiceWrapper[] serviceWrappers, bool PreserveDefaultServices)
        {
            // A copy is taken so that removed wrappers can be taken off the pending list without
            // touching the caller's array.
            ArrayList pendingList = new ArrayList(serviceWrappers);
            ArrayList removalList = new ArrayList();

            // Each pass takes the first pending wrapper together with all services that depend on
            // it.
            while (pendingList.Count > 0)
            {
                // remove service and all its dependents
                IServiceWrapper wrapperRemoved = pendingList[0] as IServiceWrapper;

                // list of ids that will be removed
                removalList.Clear();

                // fill in list of ids that will be removed
                removalList.Add(wrapperRemoved.ID);
                // Dependents are added after their service, so the list runs from a service down
                // to its dependents.
                ListOfDependentServices(removalList, wrapperRemoved.ID);

                // remove services as we work by way of the removal list storage
                for (int i = removalList.Count - 1; i >= 0; i--)
                {
                    IServiceWrapper rwrap = m_servicewrappers[(string)removalList[i]];

                    // Preserved default services stay in the dictionary; every wrapper leaves the
                    // pending list.
                    if ((PreserveDefaultServices == false) || (rwrap.PackageId != m_defaultPackage))
                    {
                        m_servicewrappers.Remove(rwrap);
                    }

                    // remove wrapper from pending
                    pendingList.Remove(rwrap);
                }
            }
        }

        public void UnloadPackageServices(string packageId)
        {
			// The false flag selects the wrappers of this package. Its exact meaning is set by
			// CreateServiceWrapperList.
			IServiceWrapper[] wrappers = m_servicewrappers.CreateServiceWrapperList( packageId, false );

            // Remove all service wrappers given and dependent service wrappers (except default) 
            UnloadServices(wrappers, true);

			// ArrayList.Remove does nothing when the package is not in the list.
			m_loadedPackages.Remove(packageId);
        }

        public void Restart(string PreservedServicesByPackageId)
        {
			// The true flag inverts the selection relative to the given package, as used by
			// CreateServiceWrapperList.
			IServiceWrapper[] list = m_servicewrappers.CreateServiceWrapperList( PreservedServicesByPackageId, true );

			// Remove all service wrappers given and dependent service wrappers (except default)
            UnloadServices(list, (PreservedServicesByPackageId != null));
        }

        /// <summary>
        /// Dependents are collected depth first. The list is also the visited set, so each ID is
        /// added only once. A cycle among dependents would still recurse without end, because every
        /// dependent is recursed into again.
        /// </summary>
        protected void ListOfDependentServices(ArrayList list, string swID)
        {
            // get the service wrapper from id of service
            IServiceWrapper wrapper = m_servicewrappers[swID];

            // get the dependents of the service wrapper 
			string[] dependents = wrapper.GetDependents();

            // compile list of dependents external to our package
            foreach (string service in dependents)
            {
                if (!list.Contains(service))
                    list.Add(service);
            }

            // list of services dependent on this wrapper
            foreach (string service in dependents)
                ListOfDependentServices(list, service);
        }

        public void LoadPackageServices(string packageId)
        {
            // Order: load the wrappers, queue the automatic ones, start the queue, then record the
            // package. Each stage raises a state event.
            OnManagerStateUpdate( new ManagerStateEventArgs( ManagerStateInfo.LoadPackageServices, packageId ) );

			// Load and Initialize IServiceWrappers
            m_servicewrappers.AddRange(
                m_exeDriver.LoadServiceWrappers(packageId));

            // Add Startup services to queue
            InitStartQueue(packageId);

            OnManagerStateUpdate( new ManagerStateEventArgs(ManagerStateInfo.StartPackageServices, packageId));

            // Start Queued Services
            m_startqueue.StartServices();

			// The package is recorded only after its services have started. If startup throws, it
			// is not listed as loaded.
			m_loadedPackages.Add( packageId );

			OnManagerStateUpdate( new ManagerStateEventArgs(ManagerStateInfo.DonePackageServices, packageId));
        }

        public void InitializePackageServices(string packageId)
        {
            // Initialize the package services
            IServiceWrapper wrapper;
            // Initialize is called on every package service in the dictionary, not only on those
            // of the given package. The packageId argument is not used.
            foreach (DictionaryEntry entry in m_servicewrappers)
            {
                wrapper = (IServiceWrapper)entry.Value;

                if (wrapper.Service is IPackageService)
                    ((IPackageService)wrapper.Service).Initialize();
            }
        }

        protected void InitStartQueue(string packageId)
        {
			IServiceWrapper[] wrappers = m_servicewrappers.CreateServiceWrapperList( packageId, false );

            // Add Service Wrappers
            foreach (IServiceWrapper wrapper in wrappers)
            {
                // Only services with automatic startup are queued. Others must be started on
                // demand.
                if (wrapper.Startup == ServiceStartupMode.Automatic || wrapper.Startup == Registration.ServiceStartup.Eager || wrapper.Startup == Registration.ServiceStartup.Default)
                    m_startqueue.AddToQueue(wrapper);
            }
        }

		public string[] LoadedPackages
		{
			// A snapshot copy is returned, so callers cannot change the internal list.
			get { return (string[]) m_loadedPackages.ToArray( typeof(string) ); }
		}

		/// <summary>
		/// The Parent Form which will show all standard framework dialog boxes. Required if used in Managed C++
		/// Applications. The framework only uses the handle of the parent.
		/// </summary>
		public Form Parent
		{
			get { return m_parentForm; }
		}

        /// <summary>
        /// Protected Raise OnServiceUpdate Event Method
        /// </summary>
        protected virtual void OnServiceUpdate( ServiceEventArgs e )
        {
            if(ServiceUpdate != null)
                ServiceUpdate( this, e );
        }

        /// <summary>
        /// Protected Raise OnManagerStateUpdate Event Method
        /// </summary>
        protected virtual void OnManagerStateUpdate( ManagerStateEventArgs e )
        {
            if(ManagerStateUpdate != null)
                ManagerStateUpdate( this, e );
        }
		
		/// <summary>
		/// Event that notifies client of service changes. This is useful when restarting a service.
		/// </summary>
		public event ServiceEventHandler ServiceUpdate;

		/// <summary>
		/// Event that notifies client of manager state changes while drivers and package services are loaded.
		/// </summary>
		public event ManagerStateEventHandler ManagerStateUpdate;

		/// <summary>
		/// This function handles the internals of the service update event. It is subscribed to the ServiceUpdate
		/// event of the service wrappers.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		internal void ServiceUpdateInternal( object sender, ServiceEventArgs e )
		{
			OnServiceUpdate( e );
		}

        /// <summary>
        /// Raised on service wrapper registration
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        private void ServiceWrappers_Adding(object key, object value)
        {
            IServiceWrapper wrapper = value as IServiceWrapper;

            // The manager forwards every wrapper's update events through its own ServiceUpdate
            // event.
            if (wrapper != null)
                wrapper.ServiceUpdate += 
                    new ServiceEventHandler(ServiceUpdateInternal);
        }

        /// <summary>
        /// Raised on service wrapper removal
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        private void ServiceWrappers_Removed(object key, object value)
        {
            IServiceWrapper wrapper = value as IServiceWrapper;

            if (wrapper != null)
            {
                // The handler is detached before disposal, so a wrapper being disposed raises no
                // further events through the manager.
                wrapper.ServiceUpdate -= 
                    new ServiceEventHandler(ServiceUpdateInternal);
                wrapper.Dispose();
            }
        }

        /// <summary>
        /// Raised on manager driver wrapper registration
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        private void ManagerDrivers_Adding(object key, object value)
        {
        }

        /// <summary>
        /// Raised on manager driver wrapper removal
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        private void ManagerDrivers_Removed(object key, object value)
        {
            IManagerDriverWrapper managerDriverWrapper = value as IManagerDriverWrapper;

            // Stopping happens in the Removed handler, so every removal from the driver dictionary
            // stops that driver.
            if(managerDriverWrapper != null)
                managerDriverWrapper.StopDriver();
        }

        /// <summary>
        /// Handed to the execution driver at initialization. It gives the driver access to the
        /// manager's internals, including setting the parent form.
        /// </summary>
        public class ManagerInfo
        {
            protected CServiceManager m_manager;
            internal ManagerInfo(CServiceManager manager)
            {
                m_manager = manager;
            }

            public IExecutionDriver ExecutionDriver
            {
                get { return m_manager.m_exeDriver; }
            }
            public ManagerDriverWrapperDictionary ManagerDrivers
            {
                get { return m_manager.m_managerdrivers; }
            }
            public ServiceWrapperDictionary ServiceWrappers
            {
                get { return m_manager.m_servicewrappers; }
            }
            public ServicesCollection Services
            {
                get { return m_manager.m_services; }
            }

            public Form ParentForm
            {
                get { return m_manager.m_parentForm; }
                set { m_manager.m_parentForm = value; }
            }
        }
	}
}
