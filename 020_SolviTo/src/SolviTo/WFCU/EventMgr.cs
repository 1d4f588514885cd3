using System;
using System.Collections;
using System.DirectoryServices;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;

using WelraRix.SolviTo.Diagnostics.PIA;

namespace SolviTo.WFCU
{
	/// <summary>
	/// Summary description for EventMgr.
	/// </summary>
	public class EventMgr
	{
		//global EventMgr
		private static EventMgr g_EventMgr;
		//ArrayList of Event
		private ArrayList m_Events = new ArrayList();

		/// <summary>
		/// Stays null when the diagnostics log cannot be created; every diagnostics write checks
		/// m_Log first, so a null here only skips that output.
		/// </summary>
		private RNADiagnosticLogMgrClass m_LogMgr;
		private IRNADiagnosticLogEx m_Log;

		//keep track of the LogFileAccessError, so that we know if we are getting file access error
		//during any of the file activities, if we do, then we will timeout out indefinitely, and we don't
		//want that to happen.
		private bool LogFileAccessError;

		//member that holds the path to the current log, without the log name
		private string m_sLogPath;

		//member that holds the name of the log file
		private string m_sLogName;

		//member that holds the full path and name of the log file
		private string m_sLogPathAndName;

		//member that holds the ReturnCode value
		private ErrorEnum m_eReturnCode;

		//default constructor
		public EventMgr()
		{
			// Any failure creating the diagnostics log is swallowed, so the tool still runs with
			// only the text log and the system event log.
			try
			{		
				//create a FT Diagnostic LogMgr object
				m_LogMgr = new RNADiagnosticLogMgrClass();

				//object for Log
				IRNADiagnosticLog log;

				//get the name for the log
				string sLogName = WFCUHelpers.GetStringFromResourceID("WFCU", "GeneralStrings");

				//create a FT Dianostic Log, with the name of WFCU, and no category.
				m_LogMgr.CreateRNADiagnosticLog(null, sLogName, out log);

				//get a real FT Log object out of the LogItem object
				m_Log = (IRNADiagnosticLogEx)log;		
			}
			catch
			{
				m_LogMgr = null;
				m_Log = null;
				//nothing to do
			}

			//setup the directory, create it, if it doesn't exist,
			//create the log file
			SetupDirectoryAndFileOfWFCULog();

			//write to log, WFCU has started
			WriteWFCUStartedInfoToLog();
		}

		//return the one and only global EventMgr object, and ensure that it was created
		public static EventMgr GlobalInstance
		{
			get
			{
				// The instance is created lazily with no locking; two threads reaching this at
				// once could each build one and each write a start entry.
				if(null == g_EventMgr)
				{
					g_EventMgr = new EventMgr();
				}
				return g_EventMgr;
			}
		}

		public void ShowMsgBox(string sMsgOrID, WFCUEventType eventType, bool bIgnoreStealthMode, params object[] args)
		{
			//check to see if it is really an ID
			//that is, check to see if the string can be located in the resx file
			string sText = "";

			//we are guaranteed to find the title
			string sTitle = "";

			//if msgOrID is an ID (aka ResourceID), and not a string,
			//then run the resource manager
			if (null != sMsgOrID && "" != sMsgOrID)
			{
				// Both lookups run only for a non-empty ID; with a null or empty ID the box shows
				// empty text and an empty title.
				sText = WFCUHelpers.GetStringFromResourceID(sMsgOrID, "ErrorStrings", args);
				sTitle = WFCUHelpers.GetStringFromResourceID("MSGBOX_TITLE", "ErrorStrings");
			}

			//update the events, and put up the message
			//record the Event
			RecordEvent(sMsgOrID, eventType, args);

			// The event is recorded before this check, so a silent run still logs it and still
			// sets the return code.
			if (true == bIgnoreStealthMode)
			{
				MessageBox.Show(sText, sTitle, MessageBoxButtons.OK);
			}
			else
			{
				//if we are running in stealth mode, then
				//we should not be displaying message boxes at all, in any cases
				if (false == Director.GlobalInstance.bSwitch_S)
				{
					MessageBox.Show(sText, sTitle, MessageBoxButtons.OK);
				}
			}
		}

		public void RecordEvent(string sMsgOrID, WFCUEventType eventType, params object[] args)
		{
			//create and Event, and push them into the ArrayList
			Event Event = new Event(sMsgOrID, eventType, args);
			// The event goes into the list before the file write, so a later file access error
			// loses nothing from the list or from the return code.
			m_Events.Add(Event);

			//write to log
			WriteLogEntry(Event.sEventMsg);

			//at the same time that we set the return code
			//set the return code
			SetReturnCodeValue(sMsgOrID);

			//also, write to the FTDiagnostics if
			//the FTDiagnostics is installed/active
			switch (eventType)
			{
				// Level numbers follow the ones LogToEventLogger and LogToFTDiags switch on: 0
				// informational, 1 error, 2 warning.
				case WFCUEventType.INFORMATIONAL:
					LogToFTDiags(Event.sEventMsg, 0);
					break;
				case WFCUEventType.ERROR:
				// UNKNOWN is logged at the error level.
				case WFCUEventType.UNKNOWN:
					LogToFTDiags(Event.sEventMsg, 1);
					break;
				case WFCUEventType.WARNING:
					LogToFTDiags(Event.sEventMsg, 2);
					break;
				default:
					break;
			}
		}

        /// <summary>
        /// Unlike RecordEvent, this leaves the return code as it is and logs with its own fixed
        /// severity and audience values.
        /// </summary>
        public void LogAudit(string sMsg)
        {
            // create a WFCUEvent, and add it to the events
            Event Event = new Event(sMsg, WFCUEventType.INFORMATIONAL);

            // add the event
            WriteLogEntry(Event.sEventMsg);
            // Added to the list after the file write here, the reverse of RecordEvent; neither
            // order depends on the other.
            m_Events.Add(Event);

            //also, write to the FTDiagnostics
            if (m_Log != null)
            {
                object dataArray = System.Reflection.Missing.Value;
                DateTime logTime;
                RNADiagnosticLogItem LogItem;
                object[] oArray1 = new object[] { dataArray };

                // set the log time to when the log
                // actually occurred, as opposed to when it was written to the 
                // log, because the clock can change during the snapshot.
                logTime = DateTime.Now;
                                                                        
                try
                {
                    m_Log.BuildItemEx(																// Log events are built before being actually logged; 
                        ref logTime,																// timestamp is when the event is logged
                        (string)null,																// Component is only for SW errors
                        (RNADiagSeverity)8,															// How serious the event is
                        (RNADiagAudience)1,															// Who can see the message this log item records
                        1,																			// Item ID
                        sMsg,																		// Description
                        ref oArray1,																// Arguments
                        (string)null,																// Stack information string (optional)
                        (string)null,																// Solution (optional; weird to ask if you already logged)
                        out LogItem);																// Actual log item that gets written in the file

                    m_Log.LogThisItemEx(LogItem, false, 0U);										// Finally, logs it
                }
                catch { }
            }           
        }

		public void ClearEvents()
		{
			m_Events.Clear();
		}

		/// <summary>
		/// The temp file is written in list order and then placed ahead of the existing log, so the
		/// whole batch lands above older entries.
		/// </summary>
		public void WriteEventsToFile()
		{
			//should only do work if it is ensured that we do have log file access
			if (true == LogFileAccessError)
			{
				return;
			}

			//create a StreamWriter for the temporary file
			string sTempFile = System.IO.Path.GetTempFileName();
			StreamWriter sw = null;

			//create it, through the sw
			try
			{
				// If this fails, sw stays null and the WriteLine below throws inside its try on
				// each event, which only sets the error flag again.
				sw = new StreamWriter(sTempFile, true);
			}
			catch
			{
				LogFileAccessError = true;
			}

			//write all events
			IEnumerator myEnum = m_Events.GetEnumerator();
			while (myEnum.MoveNext())
			{
				Event Event = (Event)myEnum.Current;
				string cLine = string.Format("{0}, \t{1}", Event.DateTime.ToString(), Event.sEventMsg);
				try
				{
					sw.WriteLine(cLine);
				}
				catch
				{
					LogFileAccessError = true;
				}
			}
			//close it up
			if (null != sw)
			{
				sw.Close();
			}

			//prepend original file to the end of the new file just created
			PrependFileToFile(sTempFile, m_sLogPathAndName);

			//delete all events
			ClearEvents();

			//spit out Leaving Message
			//but before spitting out the leave message, cool out the return code
			WriteWFCUStoppedInfoToLog();
		}

		//method determines if FT Dianostics are in fact present on the system
		public bool IsFTDiagsActive()
		{
			bool bFTDiag = false;

			//if we do have the Diagnostic Log, send events to it
			bFTDiag = (m_Log != null);
			//success
			return bFTDiag;
		}

		//write the string to Windows Event Logger
		public void LogToEventLogger(string s, int nLevel)
		{
			string sSource = "Windows Firewall Configuration Utility";
			string sLog = "Application";
			string sEvent = s;
			EventLogEntryType EventType = EventLogEntryType.Error;

			//determine the EventLogEntryType, based on the event type
			switch (nLevel)
			{
				case 0:
					// informational
					EventType = EventLogEntryType.Information;
					break;
				case 1:
					//ERROR
					EventType = EventLogEntryType.Error;
					break;
				case 2:
					//WARNING
					EventType = EventLogEntryType.Warning;
					break;
				default:
					EventType = EventLogEntryType.Error;
					break;
			}

			//write to the Event log
			try
			{
				// Checking for or creating a source can need administrative rights; any failure is
				// swallowed and the entry is lost.
				if (!EventLog.SourceExists(sSource))
				{
					EventLog.CreateEventSource(sSource, sLog);
				}

				EventLog.WriteEntry(sSource, sEvent, EventType, 0);
			}
			catch
			{
				//don't do anything
			}
		}

		public void LogToFTDiags(string s, int nLevel)
		{
			//object to point to nothing, used below
			object dataArray = System.Reflection.Missing.Value;
			//if we do have the Diagnostic Log, send events to it
			if (m_Log != null)
			{
				// Define variables required for logging an event: 
				DateTime logTime;
				RNADiagnosticLogItem LogItem;
				object[] oArray1 = new object[] { dataArray };
				// set the log time to when the log
				// actually occurred, as opposed to when it was written to the 
				// log, because the clock can change during the snapshot.
				logTime = DateTime.Now;
				// With the default branch, any level other than 0 or 2 is logged with the same
				// severity as an error.
				RNADiagSeverity rnaDataModelOtherDetails = (RNADiagSeverity)4;
				RNADiagSeverity rnaDataModelDeveloperInfo = (RNADiagSeverity)1;

				RNADiagSeverity RNASeverity = rnaDataModelDeveloperInfo;
				switch (nLevel)
				{
					case 0:
						//informational
						RNASeverity = rnaDataModelOtherDetails;
						break;
					case 1:
						//ERROR
						RNASeverity = rnaDataModelDeveloperInfo;
						break;
					case 2:
						//WARNING					
						RNASeverity = (RNADiagSeverity)2;
						break;
					default:
						//ERROR					
						RNASeverity = rnaDataModelDeveloperInfo;
						break;
				}

				try
				{
					m_Log.BuildItemEx(																// Log events are built before being actually logged; 
						ref logTime,																// timestamp is when the event is logged
						(string)null,																// Component is only for SW errors
						RNASeverity,																// How serious the event is
						(RNADiagAudience)4,															// Who can see the message this log item records
						1,																			// Item ID
						s,																			// Description
						ref oArray1,																// Arguments
						(string)null,																// Stack information string (optional)
						(string)null,																// Solution (optional; weird to ask if you already logged)
						out LogItem );																// Actual log item that gets written in the file

					m_Log.LogThisItemEx( LogItem, false, 0U );										// Finally, logs it
				}
				catch
				{
				}
			}
		}

		/// <summary>
		/// The return code line is written before the stop line; since each entry goes on top, the
		/// stop line reads above it.
		/// </summary>
		public void WriteWFCUStoppedInfoToLog()
		{
			//also, write the return code to log
			WriteWFCUReturnCodeToLog();

			//get the message from resource
			string s = WFCUHelpers.GetStringFromResourceID("LOG_WFCUSTOP",
				"GeneralStrings");

			//write the message
			WriteLogEntry(s);

			//also write the return code to log
			string sMsg = "";
			int nLevel = 0;

			//check the return code, and modify message appropriately
			if (ErrorEnum.ERR_NOERROR == eReturnCode)
			{
				sMsg = WFCUHelpers.GetStringFromResourceID("COMP_NO_ERROR",
					"GeneralStrings", m_sLogPathAndName);
				//informational
				nLevel = 0;
			}
			else
			{
				sMsg = WFCUHelpers.GetStringFromResourceID("COMP_WITH_ERRORS",
					"GeneralStrings", m_sLogPathAndName);
				//ERROR
				nLevel = 1;
			}

			//if FTDiags are active, then prefer to
			//log to FTDiags
			if (true == IsFTDiagsActive())
			{
				LogToFTDiags(sMsg, nLevel);
			}
			else
			{
				//log to Windows Logger Only
				LogToEventLogger(sMsg, nLevel);
			}
		}


		//given the string for returnmessage from command line
		//this function goes through the string, and sets the
		//value of the eReturnCode
		private void SetReturnCodeValue(string sMsgOrID)
		{
			// Each recorded event overwrites the code, so the last event decides it; an
			// informational ID not listed here, such as a null one, sets ERR_UNKNOWN.
			switch (sMsgOrID)
			{
				case "ERR_DATA":
				case "ERR_BAD_REG_KEY":
					//if error setting information in system files
					//then we have read/write file permission problem
					m_eReturnCode = ErrorEnum.ERR_DATA;
					break;
				case "ERR_DECLINE":
					m_eReturnCode = ErrorEnum.ERR_DECLINE;
					break;
				case "ERR_OPTIONS_DIR":
					m_eReturnCode = ErrorEnum.ERR_DIR;
					break;
				case "ERR_OPTIONS_FILE":
				case "ERR_NOFILES":
					m_eReturnCode = ErrorEnum.ERR_FILE;
					break;
				case "ERR_HELP":
					m_eReturnCode = ErrorEnum.ERR_HELP;
					break;
				case "ERR_MULTIPLEFILE":
					m_eReturnCode = ErrorEnum.ERR_MULTIFILE;
					break;
				case "ERR_NOERROR":
				case "WFCU_NOCHANGE":
				case "WFCU_SUCCESS":
					m_eReturnCode = ErrorEnum.ERR_NOERROR;
					break;
				case "ERR_OPTIONS":
				case "ERR_OPTIONS_NOPOS":
				case "ERR_OPTIONS_NOSWITCH":
				case "ERR_OPTIONS_NOFLAG":
				case "ERR_OPTIONS_REQARGNOTPOS":
				case "ERR_OPTIONS_NOTPOS":
				case "ERR_OPTIONS_NOARG":
				case "ERR_OPTIONS_DUPLICATE":
				case "ERR_OPTIONS_INVALIDARG":
				case "ERR_OPTIONS_CONFLICT":
				case "ERR_OPTIONS_F":
				case "ERR_OPTIONS_DEPSWMISSREQSW":
				case "ERR_NOBSWITCH":
					m_eReturnCode = ErrorEnum.ERR_OPTIONS;
					break;
				case "ERR_OS":
					m_eReturnCode = ErrorEnum.ERR_OS;
					break;
				case "ERR_SECURITY":
					m_eReturnCode = ErrorEnum.ERR_SECURITY;
					break;
				case "ERR_NO_FIREWALL_INTERFACE":
				case "ERR_WFFAIL":
					m_eReturnCode = ErrorEnum.ERR_WFFAIL;
					break;
				case "ERR_WF":
					m_eReturnCode = ErrorEnum.ERR_WF;
					break;
				case "ERR_DCOM":
					m_eReturnCode = ErrorEnum.ERR_DCOM;					
					break;
				default:
					m_eReturnCode = ErrorEnum.ERR_UNKNOWN;
					break;
			}
		}
		/// <summary>
		/// Puts an empty line on top of the log to separate this run, then writes the start entry
		/// above it.
		/// </summary>
		private void WriteWFCUStartedInfoToLog()
		{
			//should only do work if it is ensured that we do have log file access
			if (true == LogFileAccessError)
			{
				return;
			}

			//create a StreamWriter for the temporary file
			string sTempFile = System.IO.Path.GetTempFileName();
			StreamWriter sw = null;

			//create it, through the sw
			try
			{
				sw = new StreamWriter(sTempFile, true);
			}
			catch
			{
				LogFileAccessError = true;
			}

			//write an empty line
			try
			{
				sw.WriteLine("");

				//cool out the file
				sw.Close();
			}
			catch
			{
				LogFileAccessError = true;
			}

			//prepend original file to the end of the new file just created
			PrependFileToFile(sTempFile, m_sLogPathAndName);

			//put up a started message
			string s = WFCUHelpers.GetStringFromResourceID("LOG_WFCUSTART",
				"GeneralStrings", SystemInformation.ComputerName,
				SystemInformation.UserName, Environment.CommandLine);

			WriteLogEntry(s);

			LogToFTDiags(s, 0);
		}

		/// <summary>
		/// Each entry writes a one-line temp file and places it ahead of the whole log, so the log
		/// reads newest first and every entry copies the full file.
		/// </summary>
		private void WriteLogEntry(string sMessage)
		{
			//should only do work if it is ensured that we do have log file access
			if (true == LogFileAccessError)
			{
				return;
			}

			//create a StreamWriter for the temporary file
			string sTempFile = System.IO.Path.GetTempFileName();
			StreamWriter sw = null;

			//create it, through the sw
			try
			{
				sw = new StreamWriter(sTempFile, true);
			}
			catch
			{
				LogFileAccessError = true;
			}

			// The timestamp uses the current culture's format, so log lines differ from one
			// machine locale to another.
			string s = string.Format("{0}, \t{1}", DateTime.Now.ToString(), sMessage);
			try
			{
				sw.WriteLine(s);

				//cool out the file
				sw.Close();
			}
			catch
			{
				LogFileAccessError = true;
			}

			//prepend original file to the end of the new file just created
			PrependFileToFile(sTempFile, m_sLogPathAndName);
		}
		private void WriteWFCUReturnCodeToLog()
		{
			//get the name of the error codes
			string sMsg1 = ((ErrorEnum)m_eReturnCode).ToString();
			string sMsg2 = ((int)m_eReturnCode).ToString();

			//load the message, with the resource of ReturnCode
			string sMessage = WFCUHelpers.GetStringFromResourceID("WFCU_RETURNMESSAGE",
				"ErrorStrings", sMsg1, sMsg2);

			//write the return code, as the last thing
			WriteLogEntry(sMessage);
		}
		/// <summary>
		/// Runs from the constructor before any write; a failure here sets the flag and switches
		/// off every later text log write for this instance.
		/// </summary>
		private void SetupDirectoryAndFileOfWFCULog()
		{
			//should only do work if it is ensured that we do have log file access
			if (true == LogFileAccessError)
			{
				return;
			}

			//first get the log name
			m_sLogName = WFCUHelpers.GetStringFromResourceID("LOG_NAME", "GeneralStrings");

			//then get the log path
			m_sLogPath = WFCUHelpers.GetLogPath();

			//now get the full path and the log name
			m_sLogPathAndName = WFCUHelpers.GetLogPathAndName();

			//see if the path exist
			if (false == Directory.Exists(m_sLogPath))
			{
				//it doesn't exist
				//so, create the directory
				try
				{
					Directory.CreateDirectory(m_sLogPath);
				}
				catch
				{
					LogFileAccessError = true;
				}
			}

			//see if the log file exist
			if (false == File.Exists(m_sLogPathAndName))
			{
				//it doesn't exist
				//create it
				try
				{
					FileStream fs = File.Create(m_sLogPathAndName);
					fs.Close();
				}
				catch
				{
					LogFileAccessError = true;
				}
			}
		}

		// Function checks whether the Event has been cleared
		private bool EventTypeInEventList(WFCUEventType eventType)
		{
			bool found = false;
			IEnumerator myEnum = m_Events.GetEnumerator();
			// Stops at the first match; an empty list gives false.
			while (myEnum.MoveNext() && false == found)
			{
				Event Event = (Event)myEnum.Current;
				if (Event.WFCUEventType == eventType)
				{
					found = true;
				}
			}
			return found;
		}

		// Function returns specific objects
		private ArrayList GetEventTypeInEventList(WFCUEventType eventType)
		{
			// Returns a new list each time, so changing it leaves the stored events untouched.
			ArrayList EventArray = new ArrayList();

			IEnumerator myEnum = m_Events.GetEnumerator();
			while (myEnum.MoveNext())
			{
				Event Event = (Event)myEnum.Current;
				if (Event.WFCUEventType == eventType)
				{
					EventArray.Add(Event);
				}
			}
			return EventArray;
		}
		/// <summary>
		/// Result is sFile1's content followed by sFile2's old content, both stored in sFile2. For
		/// example, sFile1 "B" and sFile2 "A" leave sFile2 as "BA" and delete sFile1.
		/// </summary>
		public void PrependFileToFile(string sFile1, string sFile2)
		{
			//should only do work if it is ensured that we do have log file access
			if (true == LogFileAccessError)
			{
				return;
			}

			//copy the file to be prepended to
			//to the temp file
			try
			{
				//get a temp file name 
				string strTempFile = System.IO.Path.GetTempFileName();

				// The old content is kept in a temp copy first, because the next copy overwrites
				// sFile2.
				File.Copy(sFile2, strTempFile, true);
			
				//copy the file to the be-prepend-file,
				//to the file to be prepended to
				File.Copy(sFile1, sFile2, true);

				//now delete the source file, i.e., the file to be prepended
				File.Delete(sFile1);

				//over write the original file, i.e., the file to be prepended to
				StreamWriter sw = File.AppendText(sFile2);

				//write all contents of the temp file into
				//the original file
				StreamReader sr = new StreamReader(strTempFile);

				char[] charArray = new char[1024];
				// Peek returns -1 at end of stream; each Read returns the number of chars it
				// actually read, which may be under 1024.
				while(sr.Peek() >= 0)
				{
					int n = sr.Read(charArray, 0, 1024);
					sw.Write(charArray, 0, n);
				}

				//close all resources
				sw.Flush();
				sw.Close();
				sr.Close();

				//delete the temp file
				File.Delete(strTempFile);
			}
			catch
			{
				// A failure partway can leave sFile2 holding only the new entries, with the older
				// content left in the temp file; later writes are then skipped.
				LogFileAccessError = true;
			}
		}
		

		//define properties to access specific members
		public ErrorEnum eReturnCode
		{
			get 
			{
				return m_eReturnCode;
			}
		}
		public string sLogPath
		{
			get 
			{
				return m_sLogPath;
			}
		}
		public string sLogName
		{
			get 
			{
				return m_sLogName;
			}
		}
		public string sLogPathAndName
		{
			get 
			{
				return m_sLogPathAndName;
			}
		}
		/// <summary>
		/// Gives out the live list itself, so callers' changes affect the HasErrors style checks.
		/// </summary>
		public ArrayList Events
		{
			get 
			{
				return m_Events;
			}
		}
		public bool bHasEvents
		{
			get 
			{
				bool bHas = false;
				if (m_Events.Count > 0)
				{
					bHas = true;
				}
				return bHas;
			}
		}
		// Properties to identify final status of the Snapshot: Have been any errors/warnings/alerts?
		public bool HasErrors
		{
			get { return EventTypeInEventList(WFCUEventType.ERROR); }
		}
		public bool HasWarnings
		{
			get { return EventTypeInEventList(WFCUEventType.WARNING); }
		}
		public bool HasInformationals
		{
			get { return EventTypeInEventList(WFCUEventType.INFORMATIONAL); }
		}
		public bool HasUnknowns
		{
			get { return EventTypeInEventList(WFCUEventType.UNKNOWN); }
		}
		// Properties to return specific objects stored
		public ArrayList GetAllEventsOfTypeError
		{
			get { return GetEventTypeInEventList(WFCUEventType.ERROR); }
		}
		public ArrayList GetAllEventsOfTypeWarning
		{
			get { return GetEventTypeInEventList(WFCUEventType.WARNING); }
		}
		public ArrayList GetAllEventsOfTypeInformational
		{
			get { return GetEventTypeInEventList(WFCUEventType.INFORMATIONAL); }
		}
		public ArrayList GetAllEventsOfTypeUnknown
		{
			get { return GetEventTypeInEventList(WFCUEventType.UNKNOWN); }
		}
		
	}
}
