using System;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// One item of a log: its text, the message written for it (over RowCount lines) and where it
	/// navigates to.
	/// </summary>
	public abstract class LogItemBase
	{
		/// <summary>
		/// Separates the lines of a message.
		/// </summary>
		public const string LINE_SEPARATOR = "\r\n";

		private NavigationInfo m_NavigationInfo;

		protected LogItemBase(NavigationInfo navigationInfo)
		{
			m_NavigationInfo = navigationInfo;
		}

		public abstract string Text { get; }

		/// <summary>
		/// The text written to a log control or file.
		/// </summary>
		public virtual string Message
		{
			get { return Text; }
		}

		public virtual int RowCount
		{
			get { return 1; }
		}

		public NavigationInfo NavigationInfo
		{
			get { return m_NavigationInfo; }
			set { m_NavigationInfo = value; }
		}

		public bool CanNavigate
		{
			get { return m_NavigationInfo != null; }
		}

		public override string ToString()
		{
			return Text;
		}
	}
}
