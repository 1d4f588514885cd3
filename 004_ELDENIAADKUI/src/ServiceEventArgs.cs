/*
 * Event data carrying one IServiceWrapper, set in the constructor and readable through
 * ServiceWrapper afterwards.
 */
using System;

namespace ELDENIA.ADK.UI
{
	public class ServiceEventArgs : EventArgs
	{
		#region Data members
		private readonly IServiceWrapper m_item;
		#endregion

		#region Constructors
		public ServiceEventArgs(IServiceWrapper item)
		{
			m_item = item;
		}
		#endregion

		#region Properties
		public IServiceWrapper ServiceWrapper
		{
			get { return m_item; }
		}
		#endregion
	}
}
