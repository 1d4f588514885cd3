using System;

namespace ELDENIA.ADK.UI
{
	//////////////////////////////////////////////////////
	// ManagerState
	//////////////////////////////////////////////////////

	[Flags]
	public enum ServiceState
	{
		/// <summary>
		/// Stopped is 0, so HasFlag(ServiceState.Stopped) is true for every value; compare with ==
		/// instead.
		/// </summary>
		Stopped = 0x00,		// Service instance has not been initialized (or has been disposed).
		Started = 0x01		// Service instance has been initialized.
	};

	public enum ManagerStateInfo
	{
		LoadDrivers,
		StartDrivers,
		DoneDrivers,
		LoadPackageServices,
		StartPackageServices,
		DonePackageServices
	}

	public delegate void ManagerStateEventHandler(object sender, ManagerStateEventArgs e);
}
