using System.DirectoryServices;
using System.Windows.Forms;
using NetFwTypeLib;

namespace SolviTo.WFCU
{
	// This class holds ICMP Settings for this system's firewall

	public class ICMPSettings
	{
		// Only existing setting that is supported by the Utility

		public bool m_bAllowInboundEchoRequest;

		// Unsupported settings

		public bool m_bAllowInboundMaskRequest;
		/// <summary>
		/// These fields are public and never set here, so each stays false unless set from outside.
		/// </summary>
		public bool m_bAllowInboundRouterRequest;
		public bool m_bAllowInboundTimestamp;
		public bool m_bAllowOutboundDestinationUnreachable;
		public bool m_bAllowOutboundPacketTooBig;
		public bool m_bAllowOutboundParameterProblem;
		public bool m_bAllowOutboundSourceQuench;
		public bool m_bAllowOutboundTimeExceeded;
		public bool m_bAllowRedirect;
	}
}
