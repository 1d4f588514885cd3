using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A message of the store while reading or writing a document (e.g. an empty property that may
	/// not be empty).
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class NotifyEventArgs : EventArgs
	{
		private NotifyTypeEnum m_type;
		private string m_message;

		public NotifyEventArgs(NotifyTypeEnum type, string message)
		{
			m_type = type;
			m_message = message;
		}

		public NotifyTypeEnum Type { get { return m_type; } }

		public string Message { get { return m_message; } }
	}
}
