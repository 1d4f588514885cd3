/*
 * Stores a message, severity and audience, which are set only in the constructors, and hands the
 * optional navigation info to LogItemBase; the shorter constructor passes null for it.
 */
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Diagnostics
{
	/// <summary>
	/// A diagnostic message with its severity and audience, written to the output by the
	/// diagnostics service.
	/// </summary>
	public class DiagnosticLogItem : LogItemBase
	{
		private string m_message;
		private DiagSeverity m_severity;
		private DiagAudience m_audience;

		public DiagnosticLogItem(string message, DiagSeverity severity, DiagAudience audience)
			: this(message, severity, audience, null)
		{
		}

		public DiagnosticLogItem(string message, DiagSeverity severity, DiagAudience audience, NavigationInfo navigationInfo)
			: base(navigationInfo)
		{
			m_message = message;
			m_severity = severity;
			m_audience = audience;
		}

		public override string Text
		{
			// Joins the severity's enum name, a colon and a space, then the message; a null
			// message leaves just the prefix.
			get { return m_severity.ToString() + ": " + m_message; }
		}

		public DiagSeverity Severity
		{
			get { return m_severity; }
		}

		public DiagAudience Audience
		{
			get { return m_audience; }
		}
	}
}
