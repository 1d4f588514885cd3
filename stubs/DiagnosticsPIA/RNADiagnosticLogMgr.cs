// Stand-in for the log manager of the diagnostics COM interop assembly: a log built for a node and a provider
// appends its records to one log file, FTDiag.log (the diagnostics log the log service serves). The file is the
// registry value LogFile under HKLM\Software\WelraRix\SolviTo Diagnostics, else FTDiag.log in the local
// application data folder WelraRix\SolviTo Diagnostics.
using System;
using System.IO;
using Microsoft.Win32;

namespace WelraRix.SolviTo.Diagnostics.PIA
{
	public interface RNADiagnosticLogMgr
	{
		void CreateRNADiagnosticLog(string strNode, string strProvider, out IRNADiagnosticLog log);
	}

	public interface IRNADiagnosticLog
	{
		void LogThisItem(RNADiagnosticLogItem item);
	}

	public interface IRNADiagnosticLogEx : IRNADiagnosticLog
	{
		void BuildItemEx(ref DateTime timeStamp, string strUser, RNADiagSeverity eSeverity, RNADiagAudience eAudience,
			int nMsgID, string strText, ref object[] args, string strStack, string strSolution, out RNADiagnosticLogItem item);
		void LogThisItemEx(RNADiagnosticLogItem item, bool bFlush, uint nFlags);
	}

	public class RNADiagnosticLogMgrClass : RNADiagnosticLogMgr
	{
		public void CreateRNADiagnosticLog(string strNode, string strProvider, out IRNADiagnosticLog log)
		{
			string file = LogFilePath;
			string dir = Path.GetDirectoryName(file);
			if (dir.Length > 0)
				Directory.CreateDirectory(dir);		// a log whose folder can't be made can't be created
			log = new RNADiagnosticLogClass(strNode == null ? Environment.MachineName : strNode, strProvider, file);
		}

		/// <summary>The log file the records go to.</summary>
		public static string LogFilePath
		{
			get
			{
				using (RegistryKey key = Registry.LocalMachine.OpenSubKey("Software\\WelraRix\\SolviTo Diagnostics"))
				{
					object v = key == null ? null : key.GetValue("LogFile");
					if (v != null)
						return v.ToString();
				}
				return Path.Combine(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
					"WelraRix"), "SolviTo Diagnostics"), "FTDiag.log");
			}
		}
	}

	internal class RNADiagnosticLogClass : IRNADiagnosticLogEx
	{
		static readonly object s_lock = new object();
		readonly string m_node, m_provider, m_file;

		internal RNADiagnosticLogClass(string node, string provider, string file)
		{
			m_node = node;
			m_provider = provider;
			m_file = file;
		}

		public void BuildItemEx(ref DateTime timeStamp, string strUser, RNADiagSeverity eSeverity, RNADiagAudience eAudience,
			int nMsgID, string strText, ref object[] args, string strStack, string strSolution, out RNADiagnosticLogItem item)
		{
			RNADiagnosticLogItemClass it = new RNADiagnosticLogItemClass();
			it.Time = timeStamp.Kind == DateTimeKind.Utc ? timeStamp : timeStamp.ToUniversalTime();
			it.Severity = eSeverity;
			it.Audience = eAudience;
			it.Node = m_node;
			it.Provider = m_provider;
			it.User = strUser;
			it.MsgID = nMsgID;
			it.Text = strText;
			it.Args = args ?? new object[0];
			it.Stack = strStack;
			it.Solution = strSolution;
			item = it;
		}

		public void LogThisItem(RNADiagnosticLogItem item)
		{
			string line = ((RNADiagnosticLogItemClass)item).ToLine();
			lock (s_lock)
			{
				string dir = Path.GetDirectoryName(m_file);
				if (dir.Length > 0)
					Directory.CreateDirectory(dir);
				File.AppendAllText(m_file, line + "\n");
			}
		}

		public void LogThisItemEx(RNADiagnosticLogItem item, bool bFlush, uint nFlags)
		{
			LogThisItem(item);
		}
	}
}
