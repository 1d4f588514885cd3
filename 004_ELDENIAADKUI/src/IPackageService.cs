namespace ELDENIA.ADK.UI
{
	#region IPackageService

    /// <summary>
    /// Defines a Service that runs within the Package infrastructure.
    /// </summary>
    public interface IPackageService : System.IDisposable
    {
        /// <summary>
        /// Completes initialization of the PackageService 
        /// (maintains dependency resolution during startup).
        /// </summary>
        void Initialize();
    }
	#endregion // IPackageService
}
