/*
 * Serves one machine's diagnostic log through a cache of log items fetched from a remote read
 * service over .NET Remoting on HTTP. Connect must run first: it parses the log name, tries to
 * start the diagnostics service, and builds the remote proxy. UpdateCache then fills the cache;
 * GetCurrentTimeStamp and PopItem read the item at nNextItem, and Count reports how many are left.
 * UpdateCache resets the ready event and sets it again on every exit path, so callers can block on
 * it.
 */
using System;
using System.Collections;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Threading;
using System.Runtime.Remoting.Messaging;
using Microsoft.Win32;
using System.Xml.Serialization;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Diagnostics;

using WelraRix.SolviTo.Diagnostics.PIA;
using WelraRix.SolviTo.Diagnostics.ReaderLib;
using WelraRix.SolviTo.Diagnostics.Reader;

namespace WelraRix.SolviTo.Diagnostics.Reader
{
	#region LogReader
	/// <summary>
	/// Summary description for LogReader.
	/// </summary>
	internal class LogReader
	{
		/// <summary>
		/// Extra items requested beyond the need, so a request for 1 item asks the server for 51.
		/// </summary>
		const int CACHE_SIZE = 50;
		/// <summary>
		/// Direction and position of the last fetch; UpdateCache compares the new arguments against
		/// them to decide whether the cached items can still be used.
		/// </summary>
		RNADiagnosticDirection  m_eDir;
		RNADiagnosticPosition  m_ePos;
		
		/// <summary>
		/// Entries before nNextItem have already been handed out; the unread items run from
		/// nNextItem to the end.
		/// </summary>
		private IRNADiagnosticLogItemEx[] aCache;
		int nNextItem;
		delegate ArrayList RetreiveRecordsDelegate(ref SessionID id, int eDir, int ePos, int nOffset, int nSamplesRequested);
		IRNADiagnosticReadService			   oRemoteReader;

		SessionID sessionid;
		/// <summary>
		/// Created signaled, so a wait before any fetch returns at once.
		/// </summary>
		public AutoResetEvent	ready = new AutoResetEvent(true);

		/// <summary>
		/// Set when the direction changes: that many extra items are requested, and MergeSamples
		/// then skips that many leading items.
		/// </summary>
		bool			m_bRollbackInProgress = false;
		int				m_nRollbackSize = 0;
		/// <summary>
		/// Only ever set to true, so once a call fails every later UpdateCache skips the server and
		/// leaves the cache empty.
		/// </summary>
		bool			m_bDisconnected = false;

		string			m_strMachineName;

		#region BEGIN EXTERNAL DEFINITION

		/// <summary>
		/// Called with a null handle and fDeleteOnRelease true, it creates a new memory-backed
		/// stream that is freed when released.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("OLE32.DLL", CallingConvention = CallingConvention.StdCall, ExactSpelling=true)]
		public static extern int CreateStreamOnHGlobal(int hGlobal,bool fDeleteOnRelease, out System.Runtime.InteropServices.ComTypes.IStream pstm);
		#endregion END EXTERNAL DEFINITION

		public void Connect(int lcid,string strLog, string strFilter)
		{

			String strLogInternal = "FTDiag";
			String[] LocalArray;
	
			m_strMachineName = "localhost";

			/*****************************************************************/
			// strLog format is MACHINE\InformationTransfer
			//		The first part of the le identifies the machine
			//		The second part identifies the log source control
			/*****************************************************************/
			if(strLog != null)
				{
				// "SRV1\FTDiag" gives machine SRV1 and log FTDiag, and "FTDiag" alone keeps
				// localhost; three or more parts keep both defaults.
				LocalArray = strLog.Split('\\');
				if(LocalArray.GetLength(0) == 2)
					{
					m_strMachineName = LocalArray[0];
					strLogInternal = LocalArray[1];
					}
				else if(LocalArray.GetLength(0) == 1)
					strLogInternal = LocalArray[0];

				}

			// try to wake the RNA diagnostics svc
			try
				{
				// Any failure here, including the timeout thrown by WaitForStatus after 5 seconds,
				// is swallowed by the catch below.
				ServiceController	m_scController = new ServiceController(m_strMachineName);
				m_scController.ServiceName = "RNADiagnosticsService";

				if(m_scController.Status != ServiceControllerStatus.Running)
					{
					m_scController.Start();
					System.TimeSpan timeout = new TimeSpan(0,0,0,0,5000);
					m_scController.WaitForStatus(ServiceControllerStatus.Running,timeout);
					}
				}
			catch
				{
				// If the service is not installed or running then nothing is going to work anyway
				}

			// Passed by ref on every read so the server can update it between calls.
			sessionid = new SessionID(lcid, strLogInternal,strFilter);

			// This registers a channel if no channel is already registered

			if(ChannelServices.RegisteredChannels.GetLength(0) == 0)
				{
				// A channel is registered only when the process has none at all, so an existing
				// channel of any kind is reused.
				BinaryClientFormatterSinkProvider provider = new BinaryClientFormatterSinkProvider();
				HttpClientChannel channel = new HttpClientChannel("my client channel",provider);
				ChannelServices.RegisterChannel(channel);
				}

			String strURL = MachineSettings.GetConnectionString(m_strMachineName);
			// GetObject only builds a proxy; connection errors surface on the first
			// RetreiveRecords call.
			oRemoteReader = (IRNADiagnosticReadService)Activator.GetObject(
				typeof(IRNADiagnosticReadService), strURL);  
			m_eDir = RNADiagnosticDirection.rnaLATEST;		//start at the end
			m_ePos = RNADiagnosticPosition.rnaCURSOR;		//start at the end
		}

		/// <summary>
		/// Builds a new array with the unread old items first and the newly fetched items after
		/// them, then restarts at index 0; for example, 3 unread plus 51 fetched gives 54 items.
		/// </summary>
		void MergeSamples(ArrayList items)
		{
			if(items == null)
				items = new ArrayList();
			int i=0;
			if(aCache != null)
				i += aCache.GetLength(0)  - nNextItem;

			IRNADiagnosticLogItemEx[] aCacheNew = new IRNADiagnosticLogItemEx[i + items.Count];

			long nCur = 0;
			if(aCache != null)
			{
				while(nNextItem < aCache.GetLength(0))
				{
					System.Diagnostics.Trace.WriteLine("\nMERGING DATA");
					aCacheNew[nCur] = aCache[nNextItem];
					nCur++;
					nNextItem++;
				}
			}

			// Each record arrives as a byte array; it is written to a memory stream and rewound to
			// 0 before Load, because Write leaves the position at the end.
			foreach(Object rgBytes in items)
			{
				byte[] rgByte = (byte[])rgBytes;

				IPersistStreamInit pStrm = new RNADiagnosticLogItemClass();
				System.Runtime.InteropServices.ComTypes.IStream pStream;

				CreateStreamOnHGlobal(0,true,out pStream);
					
				pStream.Write(rgByte,rgByte.GetLength(0), IntPtr.Zero);
				pStream.Seek(0L, 0, IntPtr.Zero);
				System.Diagnostics.Trace.WriteLine("\nLOADING STREAM");
				pStrm.Load((IStream)pStream);
				aCacheNew[nCur] = (IRNADiagnosticLogItemEx)pStrm;
				nCur++;
			}

			aCache = aCacheNew;
			nNextItem = 0;

			// For example, if 4 items were unread when the direction flipped, the first 4 fetched
			// items are passed over.
			if(m_bRollbackInProgress)
				{
				nNextItem += m_nRollbackSize;
				m_bRollbackInProgress = false;
				}
		}

		public void RetreiveRecordsResults(System.IAsyncResult ar)
		{
	        RetreiveRecordsDelegate sd = (RetreiveRecordsDelegate)((AsyncResult)ar).AsyncDelegate;
			ArrayList items = sd.EndInvoke(ref sessionid, ar);
			MergeSamples(items);
			
			ready.Set();
		}

		/// <summary>
		/// There are three cases. A new position discards the cache. A new direction discards it
		/// and sets up a rollback. If neither changed and enough unread items remain, the call
		/// returns without a remote request.
		/// </summary>
		public void UpdateCache(RNADiagnosticDirection eDir, RNADiagnosticPosition ePos, int nSize)
		{
			ready.Reset();

			long i = 0;
			if(aCache != null)
				{
				if(ePos != m_ePos)		// We need to start clean
					{
					nNextItem = 0;
					aCache = null;
					}
				else if(eDir != m_eDir)
					{
					m_nRollbackSize = Count;
					nSize += m_nRollbackSize;
					m_bRollbackInProgress = true;
					nNextItem = 0;
					aCache = null;
					}
				else
					{
					i = aCache.GetLength(0)  - nNextItem;
					if(nSize <= i)
						{
						ready.Set();
						return;			// The cache already contained enough data
						}
					}
				}

			// The server is asked for the count needed plus the CACHE_SIZE margin.
			int nNeeded = nSize + CACHE_SIZE;

			/*****************************************************************/
			// Attempt READ RECORDS call to the server
			/*****************************************************************/
			try
				{
				if(m_bDisconnected)
					throw new System.ApplicationException();

				System.Diagnostics.Trace.WriteLine("\nATTEMPTING READ RECORDS");
				ArrayList items = oRemoteReader.RetreiveRecords(ref sessionid, (int)eDir, (int)ePos, 0,nNeeded);
				MergeSamples(items);
				ready.Set();
				}
			catch
				{
				// Any exception, including the one thrown when already disconnected, marks this
				// reader disconnected, empties the cache and still sets ready, so waiting threads
				// are not blocked.
				m_bDisconnected = true;
				aCache = null;
				nNextItem = 0;
				ready.Set();
				}

			// Later calls that pass rnaCACHE continue from this cache, while any other position
			// forces a clean start.
			m_ePos = RNADiagnosticPosition.rnaCACHE;
			m_eDir = eDir;
		}

		/// <summary>
		/// The cache must hold at least one unread item (Count &gt; 0); the item's "datetime"
		/// parameter must hold a DateTime.
		/// </summary>
		public DateTime GetCurrentTimeStamp()
		{
			object val;
			aCache[nNextItem].GetParam("datetime",out val);
			return (DateTime)val;
		}

		/// <summary>
		/// Callers must check Count first, because an empty or exhausted cache throws on the index.
		/// </summary>
		public IRNADiagnosticLogItemEx PopItem()
		{
			IRNADiagnosticLogItemEx logitem = aCache[nNextItem];
			nNextItem++;
			return logitem;
		}

		/*************************************************************************/
		// Return the number of messages in the cache
		/*************************************************************************/
		public int Count
		{
			get { return aCache != null ? aCache.GetLength(0)  - nNextItem : 0; }
		}

		public bool IsDisconnected
		{
			get {return m_bDisconnected;}
		}

		public string MachineName
		{
			get {return m_strMachineName;}
		}

	} /* LogReader*/
	#endregion
}
