using System;
using System.Runtime.InteropServices.ComTypes;

namespace Arena
{
	internal sealed partial class IAnimationProxyEvents_EventProvider
	{
		/// <summary>
		/// The clean-up that Dispose runs: each sink is unadvised from the connection point and the
		/// connection is dropped, so the source calls no sink afterwards.
		/// </summary>
		private void Finalize()
		{
			if (m_ConnectionPoint == null)
				return;
			foreach (object aSink in m_aEventSinkHelpers)
				m_ConnectionPoint.Unadvise((int)aSink.GetType().GetField("m_dwCookie").GetValue(aSink));
			m_aEventSinkHelpers = null;
			m_ConnectionPoint = null;
		}
	}
}
