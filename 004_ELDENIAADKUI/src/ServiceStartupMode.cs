using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The start-up modes of a service as the service manager names them.
	/// </summary>
	public static class ServiceStartupMode
	{
		/// <summary>
		/// Started with its package.
		/// </summary>
		public const ServiceStartup Automatic = ServiceStartup.Auto;
	}
}
