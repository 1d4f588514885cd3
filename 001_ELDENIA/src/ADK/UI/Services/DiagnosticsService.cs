/*
 * Passes diagnostic log items to the Output tool window's log manager, reached through a static
 * instance that the constructor sets.
 */
using System;
using ELDENIA.ADK.UI.Diagnostics;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The diagnostics service: writes diagnostic messages to the Output tool window.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "ToolWindowsServiceProvider" })]
	public class DiagnosticsService : IDisposable
	{
		private static DiagnosticsService m_instance;

		public DiagnosticsService()
		{
			m_instance = this;
		}

		public static DiagnosticsService Instance
		{
			get { return m_instance; }
		}

		public void LogItem(DiagnosticLogItem item)
		{
			OutputToolWindow output = OutputToolWindow.Instance;
			// With no Output window open, the item is dropped without error.
			if (output != null)
				output.LogManager.AddItem(item);
		}

		public void LogItems(DiagnosticLogItem[] items)
		{
			foreach (DiagnosticLogItem item in items)
				LogItem(item);
		}

		public void Dispose()
		{
			// Clears the instance only if a later service has not replaced it.
			if (m_instance == this)
				m_instance = null;
		}
	}
}
