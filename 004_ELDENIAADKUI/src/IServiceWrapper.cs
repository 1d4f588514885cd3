#region Imports

using System;
using ELDENIA.ADK.UI.Registration;

#endregion // Imports

namespace ELDENIA.ADK.UI
{
	#region IServiceWrapper

    public delegate void ServiceEventHandler(object sender, ServiceEventArgs e);

    /// <summary>
    /// Dependencies holds the services this one needs, while GetDependents gives the reverse: the
    /// services that need this one.
    /// </summary>
    public interface IServiceWrapper : IDisposable
	{
		#region Events

		/// <summary>
		/// Notifies implementation of the service has changed.
		/// </summary>
		event ServiceEventHandler ServiceUpdate;
        
        #endregion // Events

        #region Public Methods

        /// <summary>
		/// Checks if the service wrapper instance IsStarted property (i.e., if it has already been started).
		/// </summary>
		bool IsStarted { get; }

        /// <summary>
        /// True if Startup = ServiceStartup.OnDemand.
        /// </summary>
        /// <returns>True if Startup = ServiceStartup.OnDemand, false if Startup != ServiceStartup.OnDemand.</returns>
        bool CanStartOnDemand();

        /// <summary>
        /// Starts an instance of a Service.
        /// </summary>
        void StartService();

        /// <summary>
        /// Checks to see if Service referred to by "id" is a dependency of this service.
        /// </summary>
        /// <param name="id">Service Id</param>
        /// <returns>True if service referred to by "id" is a dependency of this service.</returns>
        bool IsServiceDependency(string id);

        /// <summary>
        /// Gets the Ids of the Services that are dependents of this service.
        /// </summary>
        /// <returns>Ids of the Services that are dependents of this service</returns>
        string[] GetDependents();

        /// <summary>
        /// Stops the service.
        /// </summary>
        void StopService();

        /// <summary>
        /// Gets the instance of the service.
        /// </summary>
        IDisposable Service { get; }

        string ID { get; }

        string FileName { get; }

        string ClassName { get; }

        /// <summary>
        /// A string, not a DateTime; this interface fixes no format.
        /// </summary>
        string StartupTime { get; }

        /// <summary>
        /// ServiceState.Stopped is 0, the default value of the type.
        /// </summary>
        ServiceState State { get; }

        /// <summary>
        /// Only OnDemand makes CanStartOnDemand return true; Auto is 0, the default.
        /// </summary>
        ServiceStartup Startup { get; }

        string[] Dependencies { get; }

        string PackageId { get; }

        bool Debug { get; }

        #endregion // Public Methods
    }

	#endregion // IServiceWrapper
}
