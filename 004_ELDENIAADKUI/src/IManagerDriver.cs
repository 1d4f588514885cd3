using System;

namespace ELDENIA.ADK.UI
{
	#region IManagerDriver

	/// <summary>
	/// Defines a driver that receives information from the service manager.
	/// </summary>
	public interface IManagerDriver : IDisposable
	{
		/// <summary>
		/// The attribute states the service manager no longer listens, so raising this has no
		/// effect there.
		/// </summary>
		[Obsolete("ServiceManager no longer listens to this event. It's a subject to removal.")]
		event EventHandler DriverStop;

		void ReceiveManagerInfo(CServiceManager.ManagerInfo info);
	}
	#endregion // IManagerDriver
}
