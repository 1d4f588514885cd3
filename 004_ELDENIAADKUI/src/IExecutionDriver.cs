using System;
using System.Collections.Generic;

namespace ELDENIA.ADK.UI
{
	#region IExecutionDriver
    
    /// <summary>
    /// Defines an Execution Driver that is responsible for resolving Driver Dependencies as well as 
    /// supporting Execution Services.
    /// </summary>
    public interface IExecutionDriver : IManagerDriver, IDisposable
	{
        /// <summary>
        /// Loads the Execution Services that have been registered with the specified Package ID.
        /// </summary>
        /// <param name="packageId">ID of Package.</param>
        /// <returns>List of Execution Services for the specified Package.</returns>
        IEnumerable<IServiceWrapper> LoadServiceWrappers(string packageId);

        /// <summary>
        /// Loads the Manager Drivers that have been registered for this Package.
        /// </summary>
        /// <returns>List of Manager Drivers for this Package.</returns>
        IEnumerable<IManagerDriverWrapper> LoadManagerDrivers();
	}
	#endregion // IExecutionDriver
}
