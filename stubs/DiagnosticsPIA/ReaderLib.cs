// Stand-in for the log service's ReaderLib contract: the Remoting interface the service serves at
// http://<machine>:<port>/SolviToLogReader and the session a reader carries between calls.
using System;
using System.Collections;

namespace WelraRix.SolviTo.Diagnostics.ReaderLib
{
	/// <summary>Returns up to nSamplesRequested records, each the bytes a log item loads, and moves the session's cursor.</summary>
	public interface IRNADiagnosticReadService
	{
		ArrayList RetreiveRecords(ref SessionID id, int eDir, int ePos, int nOffset, int nSamplesRequested);
	}

	[Serializable]
	public class SessionID
	{
		public int LCID;
		public string LogName;
		public string Filter;
		/// <summary>Number of records before the session's cursor; -1 for a new session (the end of the log).</summary>
		public int Cursor = -1;

		public SessionID(int lcid, string strLogName, string strFilter)
		{
			LCID = lcid;
			LogName = strLogName;
			Filter = strFilter;
		}
	}
}
