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
using System.Xml;
using System.Xml.Serialization;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Diagnostics;

using WelraRix.SolviTo.Diagnostics.PIA;
using WelraRix.SolviTo.Diagnostics.ReaderLib;
using WelraRix.SolviTo.Diagnostics.Reader;


namespace WelraRix.SolviTo.Diagnostics.Reader
{
	/// <summary>
	/// Summary description for CRNADiagnosticReader.
	/// </summary>
	[Guid("D11D6C5F-1096-4B91-BE1F-C3344B03F42D")]
	public class CRNADiagnosticReader : IRNADiagnosticReaderInternal, IRNADiagnosticReader, IEnumUnknown
	{
		RNADiagnosticDirection	m_eDir = RNADiagnosticDirection.rnaLATEST;
		RNADiagnosticPosition	m_ePos;
		WaitHandle[]			m_waits;
		LogReader[]				m_readers;
		string					m_strFilter;
		string					m_strSourceControl;
		int						m_lcid;
		bool					m_bExport;

		#region IRNADiagnosticReaderInternal
		/*************************************************************************/
		// Bind() instantiates the LogReaders specified in the XML source
		/*************************************************************************/
		public void Bind(string strXMLSourceControl, string strFilter, int LCID)
		{
			/*****************************************************************/
			// The standard reader shouldn't bind more than once.
			/*****************************************************************/
			if(m_readers !=null)
				throw new COMException("IRNADiagnosticReaderInternal.Bind() should only be called once",
					HRESULTCode.E_ABORT);

			m_strFilter = strFilter;
			ArrayList arLogs = new ArrayList();

			m_strSourceControl = strXMLSourceControl;
			m_lcid = LCID;

			/*****************************************************************/
			// Scan the XML properties from the control for machine names.
			/*****************************************************************/
			if(strXMLSourceControl != null)
				{
				/*************************************************************/
				// Setup a namespace for the XML we are about to parse.
				// Each line in the XML will be parsed and inserted into an NameTable
				// These are strings that are in essence keys that define Elements
				// or attributes.   We also need a NamespaceManager
				/*************************************************************/
				XmlNameTable nt = new NameTable();
				XmlNamespaceManager nsmgr = new XmlNamespaceManager(nt);

				// Set up default and implicit namespaces. There is a default value of XML in our case.
				nsmgr.AddNamespace( "bk", "urn:sample" );

				// We have to feed both the NameTable & NamnespaceManmager to the XmlTextReader.
				// Also the context of this piece of XML is not defined, so we have to set
				// it to NodeType.Element.
				XmlParserContext xProperties = new XmlParserContext(null, nsmgr,null, XmlSpace.None);

				XmlTextReader reader	= new XmlTextReader(strXMLSourceControl, XmlNodeType.Element, xProperties);
				reader.WhitespaceHandling = WhitespaceHandling.None;
				reader.XmlResolver = null;

				/*************************************************************/
				// Insert machine names into array list
				/*************************************************************/
				while(reader.Read()) 
					{
					if(reader.NodeType == XmlNodeType.Element && reader.Name == "Logs" && reader.Depth == 1)
						{
						while(reader.Read())
							{
							if(reader.Depth < 2)
								break;
							if(reader.Depth == 3 && reader.Name == "")
								{
								string s = reader.Value;
								if(s[0] == '"')
									s = s.Substring(1,s.Length -2);
								arLogs.Add(s);
								}
							}
						break;
						}
					}
				}

			if(arLogs.Count == 0)
				arLogs.Add("FTDiag");

			/*****************************************************************/
			// Instantiate LogReaders and make each connect to remote machine
			/*****************************************************************/
			m_readers = new LogReader[arLogs.Count];
			m_waits = new WaitHandle[arLogs.Count];
			for(int i = 0; i < arLogs.Count; i++)
				{
				m_readers[i] = new LogReader();
				m_readers[i].Connect(LCID, (string)arLogs[i],strFilter);
				m_waits[i] = m_readers[i].ready;
				}
		}

		public void SetExport(int bExport)
		{
			System.Diagnostics.Trace.WriteLine("\nSETTING EXPORT");
			if(bExport == 0)
			{
				System.Diagnostics.Trace.WriteLine("\nEXPORT FALSE");
				m_bExport = false;
			}
			else
			{
				System.Diagnostics.Trace.WriteLine("\nEXPORT TRUE");
				m_bExport =  true;
			}

		}

		public void SetPosition(RNADiagnosticPosition eRelativePosition, int nOffset)
		{
			switch(eRelativePosition)
				{
			case RNADiagnosticPosition.rnaCURSOR:
			case RNADiagnosticPosition.rnaEND:
				m_readers = null;			//reset the cache before we refresh to its new position
				Bind(m_strSourceControl, m_strFilter, m_lcid);
				m_ePos = eRelativePosition;
				break;
				}

			object rgvar;
			uint ui;

			RNADiagnosticDirection eSaveDir = m_eDir;
			if(nOffset < 0)
				{
				nOffset *= -1;
				m_eDir = m_eDir == RNADiagnosticDirection.rnaLATEST ? RNADiagnosticDirection.rnaFIRST : RNADiagnosticDirection.rnaLATEST;
				}
			
			try
				{
				while(nOffset > 0)
					{
					RemoteNext(1, out rgvar, out ui);
					if(ui == 0)
						break;
					--nOffset;
					}
				}
			catch(COMException ex)
				{
				if(ex.ErrorCode != 1)
					throw;
				}
			finally
				{
				m_eDir = eSaveDir;
				}
		}

		public void SetDirection(RNADiagnosticDirection eDirection)
		{
			m_eDir = eDirection;
		}

		#endregion
		#region IEUnknown
		
		/*************************************************************************/
		// The underlying Enumertor will become invalid so bail out.
		/*************************************************************************/
		public	void Clone(out IEnumUnknown enumUnknown)
		{
			throw new COMException("Unsupported operation", HRESULTCode.E_NOTIMPL);
		}

		/*************************************************************************/
		// This method has a problem handling the case where you"Next" the entire
		// collection and the first messages are queued in one LogReader, but the
		// later messages are in a different LogReader.
		/*************************************************************************/
		public	void RemoteNext(UInt32 celt, out Object rgvar, out UInt32 pceltFetched)
		{
			pceltFetched = 0;
			rgvar = null;
			if(celt != 1)
				{
				COMException comexception = new COMException("The first paramter to Next() must be 1",HRESULTCode.E_INVALIDARG);
				throw comexception;
				}

			/*****************************************************************/
			// Update the cache of each log reader
			/*****************************************************************/
			foreach(LogReader lr in m_readers)
				lr.UpdateCache(m_eDir, m_ePos, 1);
			m_ePos = RNADiagnosticPosition.rnaCACHE;

			/*****************************************************************/
			// Block this thread until the readers are ready, unless several
			// readers are exporting.
			/*****************************************************************/
			int nTimeout = MachineSettings.TimeOut;
			if(m_waits.Length == 1 || !m_bExport)
				System.Threading.WaitHandle.WaitAll(m_waits,nTimeout,true);

			LogReader lrOldest = null;
			DateTime dtOldest = DateTime.Now;

			/*****************************************************************/
			// Build list of machines that are disconnected
			// This is a little odd since each machine is already a disconnected
			// 1/2 round trip ago - otherwise the query wouldn't have been made.
			// We could catch timeouts.
			/*****************************************************************/
			string strDisconnected = String.Empty;
			foreach(LogReader lr in m_readers)
			{
				if(lr.IsDisconnected)
				{
					if(strDisconnected.Length > 0)
						strDisconnected += ", ";
					strDisconnected += lr.MachineName;
				}
			}

			if(strDisconnected.Length != 0)
			{
				string strMsg = "Unable to read message from the following computers: " + strDisconnected;
				COMException comexception = new COMException(strMsg, HRESULTCode.E_FAIL);
				throw comexception;
			}

			/*****************************************************************/
			// Compare-sort messages now that they are in the cache
			// Note - may need 2 caches to allow merging between multiple ready events.
			/*****************************************************************/
			foreach(LogReader lr in m_readers)
				{
				if(lr.Count > 0)
					{
					DateTime dtCurrent = lr.GetCurrentTimeStamp();
					if(lrOldest == null || ((m_eDir == RNADiagnosticDirection.rnaLATEST && dtCurrent < dtOldest) ||
						(m_eDir == RNADiagnosticDirection.rnaFIRST  && dtCurrent > dtOldest)))
						{
						lrOldest = lr;
						dtOldest = dtCurrent;
						}
					}
				}

			/*****************************************************************/
			// Enqueue the message and pass back the message to the requestor
			// If the caller wants more than 1 message we could keep ennumerating
			// until the celt parameter is satisfied.   For now just assume 
			//celt = 1.
			/*****************************************************************/
			if(lrOldest != null)
				{
				RNADiagnosticLogItemClass logitem = (RNADiagnosticLogItemClass)lrOldest.PopItem();
				rgvar = logitem; 
				++pceltFetched;
				}

			if(pceltFetched != celt)
				throw new COMException("End of the collection", 1);
		}

		public	void Reset()
		{
			/*****************************************************************/
			// Revert back to the end of log position
			/*****************************************************************/
			SetPosition(RNADiagnosticPosition.rnaCURSOR,0);
			m_eDir = RNADiagnosticDirection.rnaLATEST;
		}

		public	void Skip(UInt32 celt)
		{
			// Useful for import scenario.  
			object o;
			uint u;
			// could be more efficient if we could do this locally.
			for(;celt > 0; celt--)
				RemoteNext(1, out o, out u);
		}
		#endregion
	}
}
