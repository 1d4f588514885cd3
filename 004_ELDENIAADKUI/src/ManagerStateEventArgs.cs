/*
 * Event data pairing a ManagerStateInfo with the package ID it concerns; both are set once in the
 * constructor and can only be read afterwards.
 */
using System;

namespace ELDENIA.ADK.UI
{
	public class ManagerStateEventArgs : EventArgs
	{
		#region Data members
		private readonly ManagerStateInfo m_info;
		private readonly string m_packageId;
		#endregion

		#region Constructors
		public ManagerStateEventArgs(ManagerStateInfo info, string packageId)
		{
			m_info = info;
			m_packageId = packageId;
		}
		#endregion

		#region Properties
		public ManagerStateInfo Info
		{
			get { return m_info; }
		}
		
		public string PackageID
		{
			get { return m_packageId; }
		}
		#endregion
	}
}
