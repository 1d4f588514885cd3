using System;
using System.IO;
using System.Diagnostics;
using System.Collections;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Resources;

using SolviTo.WFCU.Utility;


namespace SolviTo.WFCU
{
	/// <summary>
	/// Summary description for Director.
	/// </summary>
	public class Director
	{
		ThreadStart m_ThreadStart;

		WFCUApp m_WFCUApp;
	
		string m_sBaseFilePath;

		FWState m_ForceFirewallState = FWState.OnWithExceptions;
	
		FWState m_FirewallState = FWState.OnWithExceptions;

		SortedList /* Program names, files paths */ 
			m_AuthorizedAppsRemovedList = new SortedList();

		bool m_bSwitch_B;
		bool m_bSwitch_F;
		bool m_bSwitch_G;
		bool m_bSwitch_I;
		bool m_bSwitch_M;
		bool m_bSwitch_S;
		bool m_bSwitch_V;
		bool m_bSwitch_QuestionMark;
		bool m_bControlStepsSuccess;

		bool m_bChangesExist;

		bool m_bQuestionableInput;

		bool m_bDCOMConfig;

		bool m_bIISOpen;

		ArrayList m_ControlFileList = new ArrayList();  
		ArrayList m_ValidatedLocalizedList = new ArrayList();
	
		XmlDocument m_MasterFile = new XmlDocument();

		XmlDocument m_ChangesFile = new XmlDocument();

		int m_nMiddleSteps = -1;


		bool m_bSwitchCommandLine;
		bool m_bSwitchControl;
		bool m_bValidateAndLocalize;
		bool m_bFormMasterControlFile;
		bool m_bCompareControlFileToCurrentFWSettings;

		bool m_bOSAndSecurityOK;
		bool m_bOSSupported;


		// The Singleton stuff
		private static Director g_Director;

		public Director()
		{
			m_WFCUApp = WFCUApp.GlobalInstance;
			m_ThreadStart = new ThreadStart( ControlSteps );
		}

		public static Director GlobalInstance {
			get {
				if( g_Director == null ) {
					g_Director = new Director();
				}
				return g_Director;
			}
		}
		public bool bOSAndSecurityOK {
			get { return m_bOSAndSecurityOK; }
		}

		public int nMiddleSteps {
			get { return m_nMiddleSteps; }
		}

		public string sBaseFilePath {
			get { return m_sBaseFilePath; }
		}
		
		public bool bDCOMConfig {
			get { return m_bDCOMConfig; }
			set { m_bDCOMConfig = value; }
		}
		public bool bQuestionableInput {
			get { return m_bQuestionableInput; }
		}

		public bool bChangesExist {
			get { return m_bChangesExist; }
		}

		public XmlDocument ChangesFile {
			get { return m_ChangesFile; }
		}
		public ThreadStart EntryPoint {
			get { return m_ThreadStart; }
		}
		public FWState FirewallState {
			get { return m_FirewallState; }
			set { m_FirewallState = value; }
		}
		public FWState ForceFirewallState {
			get { return m_ForceFirewallState; }
		}

		public bool bSwitch_B {
			get { return m_bSwitch_B; }
		}

		public bool bSwitch_F {
			get { return m_bSwitch_F; }
		}

		public bool bSwitch_S {
			get { return m_bSwitch_S; }
		}

		public bool bControlStepsSuccess {
			get { return m_bControlStepsSuccess; }
		}

		public bool bSwitchCommandLine {
			get { return m_bSwitchCommandLine; }
		}

		public bool bSwitch_QuestionMark {
			get { return m_bSwitch_QuestionMark; }
		}

		public bool bSwitch_V {
			get { return m_bSwitch_V; }
		}
		public SortedList AuthorizedAppsRemovedList {
			get { return m_AuthorizedAppsRemovedList; }
		}
		public void ApplyChangesToFW()
		{
			bool bApplyChangesSuccess, bSetStateOfFirewall;
			bApplyChangesSuccess = true;
			bSetStateOfFirewall = true;
			ApplyChangesToFirewall aCTF = 
				new ApplyChangesToFirewall( m_ChangesFile );
  
			// Add exceptions
			bApplyChangesSuccess = aCTF.ApplyChanges();

			// The firewall state is only changed after all exceptions were added, so a failed add
			// never leaves a new state in place.
			if( bApplyChangesSuccess )
				// Turn on or off
				bSetStateOfFirewall = SetStateOfFirewall();

			if( !bApplyChangesSuccess || !bSetStateOfFirewall ) 
			{
				 // only called interactive mode
				if( !bSwitch_S )
				{
					string sLogPathAndName = WFCUHelpers.GetLogPathAndName();
					FinalMsgForm finalMsgForm = new FinalMsgForm();
					finalMsgForm.SetMessageText(
						WFCUHelpers.GetStringFromResourceID("ERR_WFFAIL", "ErrorStrings", sLogPathAndName));
					finalMsgForm.SetFileLink( sLogPathAndName );
					finalMsgForm.ShowDialog();
				}
			}
	
		}

		public void UpdateDCOMAnonPermissions()
		{
			try
			{
				WFCUHelpers.ApplyDCOMLimits();
				EventMgr.GlobalInstance.LogAudit("WFCU_DCOMCHANGE");
			}
			catch (Exception e)
			{
				string sLogPathAndName = WFCUHelpers.GetLogPathAndName();
				EventMgr.GlobalInstance.ShowMsgBox("ERR_DCOM", WFCUEventType.ERROR, false, sLogPathAndName);
				EventMgr.GlobalInstance.RecordEvent( "ERR_DCOM_EXCEPTION", WFCUEventType.ERROR, e );
			}
		}

		/// <summary>
		/// Chooses the wanted state: the -F argument wins, stealth mode keeps the current state,
		/// otherwise the state chosen interactively is used. Returns false only if a write was
		/// attempted and reading it back shows a different state.
		/// </summary>
		public bool SetStateOfFirewall()
		{
			bool b = true;
			FWState sas;
			if (m_bSwitch_F)
			{
				sas = m_ForceFirewallState;
			}
			else
			{
				if (m_bSwitch_S)
				{
					sas = FWWrapper.GlobalInstance.FirewallState;
				}
				else
				{
					sas = m_FirewallState;

				}
			}

			if( sas != FWWrapper.GlobalInstance.FirewallState )
			{
				FWWrapper.GlobalInstance.FirewallState = sas;
				FWState fwb = FWWrapper.GlobalInstance.FirewallState;
				// The state is read back after writing because the setter may not take effect; a
				// mismatch is reported as failure.
				if (sas != fwb)
				{
					b = false;
				}

			}
			return b;

		}

		/// <summary>
		/// This is a thread where we handle the flow of the steps of sequential 
		/// </summary>
		private void ControlSteps() 
		{
			m_bSwitchCommandLine = SwitchesAndCommandLine();
			SetStealthModeFlag();

			// In stealth mode every profile is handled in turn, and only the last call passes true
			// so the app is told to exit once, after the final profile.
			if( bSwitch_S )
			{
				// if Public profile is active then handle it first
				if( FWWrapper.GlobalInstance.PublicProfileIsActive )
				{
					ControlStepsProfile( NetFwPublicTypeLib.NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT, false );
				}

				ControlStepsProfile( NetFwPublicTypeLib.NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN, false );
				ControlStepsProfile( NetFwPublicTypeLib.NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD, true );
			}

			else
			{
				ControlStepsProfile( NetFwPublicTypeLib.NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT, true );
			}

		}


		/// <summary>
		/// This is a thread where we handle the flow of the steps of sequential 
		/// </summary>
		private void ControlStepsProfile( NetFwPublicTypeLib.NET_FW_PROFILE_TYPE_ type,
			bool bExit ) 
		{ 
			FWWrapper.GlobalInstance.profileTypeRequested = type;

			// Log start
			string sLog = WFCUHelpers.GetStringFromResourceID( "CONFIGPROFILE", "GeneralStrings", type.ToString() );
			EventMgr.GlobalInstance.LogAudit(sLog);

			m_bOSAndSecurityOK = CheckOSAndSecurity();

			// The switches are parsed again for each profile; flags already set stay set, and
			// control files are added to the same list each time.
			if( m_bSwitchCommandLine )
				m_bSwitchControl = SwitchControl();

			if( m_bSwitchControl )
			{
				if( !m_bSwitch_QuestionMark && !m_bSwitch_V ) 
				{
					m_bValidateAndLocalize = ValidateAndLocalize();
				}
			}
			if( m_bValidateAndLocalize )
			{
				if( !m_bSwitch_V )
				{
					if( m_bSwitch_I || m_bSwitch_G || m_bSwitch_M )
					{
						if( !m_bSwitch_QuestionMark )
						{
							m_bFormMasterControlFile = FormMasterControlFile();
						}
					}
				}
			}

			if( m_bFormMasterControlFile )
			{
				if( !m_bSwitch_V && !m_bSwitch_QuestionMark && m_bOSAndSecurityOK ) 
				{
					m_bCompareControlFileToCurrentFWSettings = 
						CompareControlFileToCurrentFWSettings();
				}
			}
			// When the OS is supported but the firewall is not writable, only the DCOM limits may
			// still be applied; m_bControlStepsSuccess is left unchanged in this branch.
			if( m_bOSSupported && !m_bOSAndSecurityOK )
			{

				/* if security is not enough, we cannot change the firewall 
				 * settings, however, we can still set the DCOM settings 
				 * depending on what is requsested by the user. 
				 * Therefore, bControlStepsSuccess should be set to false 
				 * since we cannot change the firewall settings
				 */
				if( m_bDCOMConfig )
				{
					UpdateDCOMAnonPermissions();
				}
			}

			/* Switch ? and -V are specail cases in terms of validating 
			 * m_bControlStepsSuccess. If -V switch is used, we check to see
			 * that there are no error messages will executing control steps
			 */ 
			else if( m_bSwitch_QuestionMark || m_bSwitch_V ) 
			{
				// For help and verify runs success depends only on parsing and switch handling,
				// since no master or changes file is built.
				m_bControlStepsSuccess = ( m_bSwitchCommandLine && m_bSwitchControl );
			}	

				// Normal case
			else
			{
				// The normal case needs every step, in order, to have succeeded; any false step
				// makes the whole run fail.
				m_bControlStepsSuccess = ( m_bSwitchCommandLine &&	
				m_bOSAndSecurityOK &&
							m_bSwitchControl && 
							m_bValidateAndLocalize && 
							m_bFormMasterControlFile && 
							m_bCompareControlFileToCurrentFWSettings );
			}

			WFCUApp.GlobalInstance.DoneProcessing( bExit );

			if( !bExit )  // called when in STEALTH mode
			{ 
				// Between stealth-mode profiles the removed-apps list is cleared so the next
				// profile's verification starts empty and its audit log lists only its own
				// removals.
				m_AuthorizedAppsRemovedList.Clear();
			}

			Trace.WriteLine("Director.ControlSteps() function is done is done");

		}

		
		private bool CheckOSAndSecurity()
		{
			bool bOSSupported = true;
			bool bSecurityOK = true;
			m_bOSSupported = true;
			// check OS Version.
			WindowsVersionVerifier winVerVer  =  new WindowsVersionVerifier();
			// XP before SP2 and Server 2003 before SP1 are rejected; an unsupported OS returns
			// false without touching the firewall interface.
			if( !winVerVer.IsWindowsXPSP2OrGreater() || ( winVerVer.IsWindowsServer2003OrGreater() &&
				!winVerVer.IsWindowsServer2003SP1OrGreater() ) )
			{
				EventMgr.GlobalInstance.ShowMsgBox(ErrorEnum.ERR_OS.ToString(), 
					WFCUEventType.ERROR, false);
				bOSSupported = false;
				m_bOSSupported = false;
			}

			// check for security issues
			if( bOSSupported )
			{
				try
				{
					if( !FWWrapper.GlobalInstance.FirewallWritable )
					{
						EventMgr.GlobalInstance.ShowMsgBox(
							ErrorEnum.ERR_SECURITY.ToString(), 
							WFCUEventType.ERROR, false );
						bSecurityOK = false;
					}
				}
				catch( Exception )
				{
					EventMgr.GlobalInstance.ShowMsgBox( "ERR_NO_FIREWALL_INTERFACE", 
														WFCUEventType.ERROR, false );
					 bSecurityOK = false;
				}
			}

			if( bOSSupported )
			{ 
				return bSecurityOK;
			}

			return false;


		}

		private void SetStealthModeFlag()
		{
			if( OptionsMgr.GlobalInstance.ContainsKey( "S" ) )
			{
				m_bSwitch_S = true;
			}
		}

		/// <summary>
		/// This gives out what to do according to the switches given during WFCU execution
		/// </summary>
		private bool SwitchControl()
		{
			bool bSwitchControl = true;

			// No switches at all is treated the same as asking for help.
			if( OptionsMgr.GlobalInstance.ContainsKey( "?" ) || OptionsMgr.GlobalInstance.Count == 0 )
			{
				m_bSwitch_QuestionMark = true;
				EventMgr.GlobalInstance.RecordEvent( "ERR_HELP", WFCUEventType.ERROR );
			}

			//// when to run the WFCUApp UserInterface main form
			if( !m_bSwitch_S && !m_bSwitch_QuestionMark )
			{
				WFCUApp.GlobalInstance.ShowDialog();
			}

			if( OptionsMgr.GlobalInstance.ContainsKey( "B" ) )
			{
				m_bSwitch_B = true;
				// find base file and reset the baseline
				int nIndexOfB = OptionsMgr.GlobalInstance.IndexOfKey( "B" );
				m_sBaseFilePath = OptionsMgr.GlobalInstance.GetByIndex( nIndexOfB ).ToString();
			}
		
			if( OptionsMgr.GlobalInstance.ContainsKey( "F" ) )
			{
				m_bSwitch_F = true;

				int nIndexOfF = OptionsMgr.GlobalInstance.IndexOfKey( "F" );
				string sForceArg = OptionsMgr.GlobalInstance.GetByIndex( nIndexOfF ).ToString();

				// Any -F argument other than "1" or "2" leaves the forced state at its default of
				// on with exceptions.
				if( sForceArg == "1" ) // stop firewall
				{
					m_ForceFirewallState = FWState.Off;
				}
				else if ( sForceArg == "2" ) // start firewall, only exceptions
				{
					m_ForceFirewallState = FWState.OnWithExceptions;
				}
			
			}

			// -I, -M and -G are exclusive in effect: only the first one present, in that order, is
			// used.
			if( OptionsMgr.GlobalInstance.ContainsKey( "I" ) )
			{
				m_bSwitch_I = true;
				bSwitchControl = IndividualControlFile();
			}

			//// if -M switch
			else if( OptionsMgr.GlobalInstance.ContainsKey( "M" ) )
			{
				m_bSwitch_M = true;
				bSwitchControl = MultipleFileControlFile();
			}
				
			//// if -G switch
			else if ( OptionsMgr.GlobalInstance.ContainsKey( "G" ) )
			{
				m_bSwitch_G = true;
				bSwitchControl = DirectoryOfControlFiles();
			}
		
			if( OptionsMgr.GlobalInstance.ContainsKey( "S" ) ) // if -S switch
			{
				m_bSwitch_S = true;
			}

			if( OptionsMgr.GlobalInstance.ContainsKey( "V" ) ) // if -V switch 
			{
				m_bSwitch_V = true;
				// A -V run overwrites the result of any control-file switch above it.
				bSwitchControl = VerifyFWProcesses();
			}
			return bSwitchControl;
		}


		/// <summary>
		/// If there are a multiple amount of control files in the single given folder, this will put 
		/// them in the m_ControlFileList
		/// </summary>
		private bool DirectoryOfControlFiles()
		{
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_DIROFCFILES");
			bool bDirectoryOfControlFiles = true;

			//read from a folder
			int nIndexOfG = OptionsMgr.GlobalInstance.IndexOfKey( "G" );
			string sFileOrPath = OptionsMgr.GlobalInstance.GetByIndex( nIndexOfG ).ToString();
			DirectoryInfo dirInfo = new DirectoryInfo( sFileOrPath );

			// Only files with the .wfcu extension in the top folder are taken; subfolders are not
			// searched.
			FileInfo[] filesInDir = dirInfo.GetFiles( "*.wfcu" );
			foreach(FileInfo foundFile in filesInDir)
			{
				m_ControlFileList.Add( foundFile );
			}
			m_nMiddleSteps = m_ControlFileList.Count;
			if( m_ControlFileList.Count == 0 )
			{
				EventMgr.GlobalInstance.RecordEvent( "ERR_NOFILES", WFCUEventType.ERROR, sFileOrPath );
				bDirectoryOfControlFiles = false;
			}

			return bDirectoryOfControlFiles;
		}
	

		/// <summary>
		/// If there is only a single file of control then this will put it in the m_ControlFileList
		/// </summary>
		private bool IndividualControlFile()
		{
			bool bIndividualControlFile = true;
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_INDIVCFILE" );
			int nIndexOfI = OptionsMgr.GlobalInstance.IndexOfKey( "I" );
			string sFileOrPath = OptionsMgr.GlobalInstance.GetByIndex( nIndexOfI ).ToString();

			// The file is not checked for existence here, so a missing file surfaces later as a
			// validation error.
			FileInfo file = new FileInfo( sFileOrPath );

			m_ControlFileList.Add( file );
			m_nMiddleSteps = m_ControlFileList.Count;
			return bIndividualControlFile;
		}


		/// <summary>
		/// if there is the -M switch, put all the files from this file into the m_ControlFileList
		/// These are full paths of where to get the files to input into control file
		/// </summary>
		private bool MultipleFileControlFile()
		{
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_MULTICFILES" );
			bool bMultipleFileControlFile = true;
			int nIndexOfM = OptionsMgr.GlobalInstance.IndexOfKey( "M" );
			string sFileOrPath = OptionsMgr.GlobalInstance.GetByIndex( nIndexOfM ).ToString();

			FileInfo fileToRead = new FileInfo( sFileOrPath );

			StreamReader streamReader = fileToRead.OpenText();
			string sTempLine = null;
			sTempLine = streamReader.ReadLine();

			while ( sTempLine != null )
			{
				// Each line is taken as a full path; missing files produce a warning and are
				// skipped, and the run fails only if none remain.
				if( File.Exists( sTempLine ) )
				{
					FileInfo fileOfControl = new FileInfo( sTempLine );
					m_ControlFileList.Add( fileOfControl );
				}
                
				else
				{
					EventMgr.GlobalInstance.RecordEvent( "WARN_MULTIPLEFILE", WFCUEventType.WARNING, sFileOrPath, sTempLine );
				}
                
				sTempLine = streamReader.ReadLine();
			}
			m_nMiddleSteps = m_ControlFileList.Count;
			if( m_ControlFileList.Count == 0 )
			{
				EventMgr.GlobalInstance.RecordEvent( "ERR_MULTIPLEFILE", WFCUEventType.ERROR, sFileOrPath );
				bMultipleFileControlFile = false;
			}

			return bMultipleFileControlFile;
		}


		/// <summary>
		/// if there is the -V switch put unmatched apps into the 
		/// m_AuthorizedAppsRemovedList and remove them from the firewall
		/// </summary>
		private bool VerifyFWProcesses()
		{
			string log = "";
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_VERIFY" );
			FWWrapper firewallWrapper = FWWrapper.GlobalInstance;
			SortedList authorizedAppsList = firewallWrapper.GetAuthorizedApps();
			// The count minus two is the step total the progress display uses; with fewer than two
			// authorized apps it goes to zero or negative.
			m_nMiddleSteps = authorizedAppsList.Count - 2;
			// Apps are removed from the firewall while their keys are being enumerated; this
			// relies on GetAuthorizedApps returning a list separate from the firewall's own
			// collection.
			foreach( string progPath in authorizedAppsList.Keys)
			{
				WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_VERIFY_APP", progPath );

				if( !File.Exists( progPath ) )
				{
					firewallWrapper.RemoveAuthorizedApp( progPath );
					string pathOrFile = progPath;
					if( pathOrFile != null )
					{
						int position;
						position = pathOrFile.LastIndexOf("\\");
						// Keeps only the text after the last backslash as the key, e.g.
						// "C:\Apps\run.exe" becomes "run.exe"; with no backslash LastIndexOf gives
						// -1 and nothing is removed.
						pathOrFile = pathOrFile.Remove( 0, position + 1  );
					}
					// Two missing programs with the same file name in different folders share one
					// key, so only the first path found is recorded.
					if( !m_AuthorizedAppsRemovedList.ContainsKey( pathOrFile ) )
					{
						m_AuthorizedAppsRemovedList.Add( pathOrFile, progPath );
					}
				}
			}

			if ( m_AuthorizedAppsRemovedList.Count != 0 )
			{
				m_bChangesExist = true;
			}

			if (m_AuthorizedAppsRemovedList.Count != 0)
			{
				log = WFCUHelpers.GetStringFromResourceID("VerifiedApps", "AuditStrings");
				int j = 1;
				// Builds "name at path" entries joined by ", " with no separator after the last,
				// e.g. two removals give "a.exe at C:\x\a.exe, b.exe at C:\y\b.exe" after the
				// prefix.
				for (int i = 0; i < m_AuthorizedAppsRemovedList.Count; i++)
				{
					string key = (string)m_AuthorizedAppsRemovedList.GetKey(i);
					string value = (string)m_AuthorizedAppsRemovedList.GetByIndex(i);
					string info = key + " at " + value;

					log += info;

					if (j < m_AuthorizedAppsRemovedList.Count)
					{
						log += ", ";
					}

					j++;
				}
				// Log audit of changes
				EventMgr.GlobalInstance.LogAudit(log);
			}

			return true;
		}


		/// <summary>
		/// Builds the switches from the command line arguments and verifies 
		/// whether they are allowed and grouped together properly
		/// </summary>
		private bool SwitchesAndCommandLine()
		{
			bool bSwitchesAndCommandLine = true;
			bool verifiedOptions = true;

			//Get the args array.
			string[] commandLineArgs = Environment.GetCommandLineArgs();

			//Shrink the array by 1, dropping the executable app name, Create a new array.
			string[] shortenedArgArray = new string[commandLineArgs.Length - 1]; 

			//Copy the old array into the new one, but shift it by one so we don't get the exe name.
			Array.Copy( commandLineArgs, 1, shortenedArgArray, 0, commandLineArgs.Length - 1 );

			OptionsMgr optionsMgr  = OptionsMgr.GlobalInstance ;

			bSwitchesAndCommandLine = optionsMgr.BuildSwitches( shortenedArgArray );

			verifiedOptions = optionsMgr.VerifySwitches();

			// Both building and verification must succeed; verification runs even when building
			// fails.
			if( bSwitchesAndCommandLine )
			{
				return verifiedOptions;
			}

			return false;
		}


		/// <summary>
		/// Validates the XML control files ( using the XSD ) which were found in the m_ControlFileList
		/// Then, all those documents are inputted into the m_ValidatedLocalizedList
		/// </summary>
		private bool ValidateAndLocalize()
		{
			// "Validating and localizing"
			bool bValidateAndLocalize = true;
			string sSingleFile = "No file";
			// loop thru list


			for( int i = 0; i < m_ControlFileList.Count; i++ )
			{
				try
				{
					// The name is read first so that an exception during validation is reported
					// against the right file.
					sSingleFile = ((FileInfo)m_ControlFileList[i]).FullName;
					WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_VALIDATELOCALIZE", sSingleFile);

					XmlDocument xmlDoc = WFCUHelpers.ValidateAndLocalize( sSingleFile );
					m_ValidatedLocalizedList.Add( xmlDoc );
				}
				catch( Exception e )
				{
					EventMgr.GlobalInstance.RecordEvent( "ERR_DATA", WFCUEventType.ERROR, sSingleFile, e.Message );
					// One bad file fails the step but the loop continues, so every invalid file is
					// reported.
					bValidateAndLocalize = false;
				}
			}	
			return bValidateAndLocalize;

		}


		
		private bool FormMasterControlFile()
		{
			bool bFormMasterControlFile = true;;
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_MASTERFILE" );

			FormMasterControlFile formMasterControlFile = new FormMasterControlFile( 
				m_ValidatedLocalizedList );
			bFormMasterControlFile = formMasterControlFile.FormFile();
			m_MasterFile = formMasterControlFile.MasterFile;

			// this is for if we will change the DCOM settings at the beginning of execution since
			// there is a problem with IIS if this is done at the end of execution.
			m_bDCOMConfig = formMasterControlFile.bDCOMConfig;

			// Not being used right now this will show if iis admin tool is open 
			m_bIISOpen = formMasterControlFile.bIISOpen;

			// A null master file fails the step even when FormFile reported success.
			if( m_MasterFile == null )
			{
				bFormMasterControlFile = false;
			}

			return bFormMasterControlFile;

		}


		private bool CompareControlFileToCurrentFWSettings()
		{
			bool bCompareControlFileToCurrentFWSettings = true;
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_CHANGESFILE" );
			WFCUApp.GlobalInstance.UpdateStatusMsg( "STAT_CHANGESFILE" );

			FormChangesFile formChangesFile = new FormChangesFile( m_MasterFile );
			bCompareControlFileToCurrentFWSettings = formChangesFile.FormFile();
			m_bChangesExist = formChangesFile.bChangesExist;
			m_bQuestionableInput = formChangesFile.bQuestionableInput;

			m_ChangesFile = formChangesFile.ChangesFile;
			// A null changes file fails the step regardless of what FormFile returned.
			if( m_ChangesFile == null )
			{
				bCompareControlFileToCurrentFWSettings = false;
			}

			return bCompareControlFileToCurrentFWSettings;

		}
	}
}
