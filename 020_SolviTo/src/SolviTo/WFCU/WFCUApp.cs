using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using SolviTo.WFCU.Utility;

namespace SolviTo.WFCU
{
	/// <summary>
	/// The utility's status window and start. Director runs the steps and reports here; when they are done the
	/// changes are shown (and applied once the user accepts them, or at once in stealth mode), the reports and the
	/// log are written and the final message is shown.
	/// </summary>
	public class WFCUApp : System.Windows.Forms.Form
	{
		// The Singleton stuff
		private static WFCUApp g_WFCUApp;

		private Label m_Status;
		private TextBox m_Changes;
		private ComboBox m_State;
		private Button m_Apply;
		private Button m_Decline;
		private bool m_bAnswered;
		private bool m_bAccepted;

		[STAThread]
		static int Main()
		{
			Director.GlobalInstance.EntryPoint();
			return (int)EventMgr.GlobalInstance.eReturnCode;
		}

		public WFCUApp()
		{
			Text = "Windows Firewall Configuration Utility";
			ClientSize = new Size( 520, 360 );
			m_Status = new Label();
			m_Status.SetBounds( 8, 8, 504, 40 );
			m_Changes = new TextBox();
			m_Changes.Multiline = true;
			m_Changes.ReadOnly = true;
			m_Changes.ScrollBars = ScrollBars.Vertical;
			m_Changes.SetBounds( 8, 56, 504, 256 );
			m_State = new ComboBox();
			m_State.DropDownStyle = ComboBoxStyle.DropDownList;
			m_State.Items.AddRange( new object[] { FWState.Off, FWState.OnWithExceptions, FWState.OnWithoutExceptions } );
			m_State.SetBounds( 8, 324, 200, 24 );
			m_Apply = new Button();
			m_Apply.Text = "Apply";
			m_Apply.SetBounds( 352, 324, 75, 24 );
			m_Apply.Click += delegate { m_bAccepted = true; m_bAnswered = true; };
			m_Decline = new Button();
			m_Decline.Text = "Decline";
			m_Decline.SetBounds( 437, 324, 75, 24 );
			m_Decline.Click += delegate { m_bAnswered = true; };
			m_Changes.Visible = m_State.Visible = m_Apply.Visible = m_Decline.Visible = false;
			Controls.AddRange( new Control[] { m_Status, m_Changes, m_State, m_Apply, m_Decline } );
			FormClosed += delegate { m_bAnswered = true; };
		}

		public static WFCUApp GlobalInstance {
			get {
				if( g_WFCUApp == null ) {
					g_WFCUApp = new WFCUApp();
				}
				return g_WFCUApp;
			}
		}

		/// <summary>
		/// Shows the status window while the steps run on.
		/// </summary>
		public new void ShowDialog()
		{
			Show();
			Application.DoEvents();
		}

		public void UpdateStatusMsg( string sID, params object[] args )
		{
			m_Status.Text = WFCUHelpers.GetStringFromResourceID( sID, "GeneralStrings", args );
			Application.DoEvents();
		}

		/// <summary>
		/// Called by Director after the steps of each profile; bExit is true after the last one.
		/// </summary>
		public void DoneProcessing( bool bExit )
		{
			Director director = Director.GlobalInstance;
			EventMgr eventMgr = EventMgr.GlobalInstance;

			if( director.bControlStepsSuccess && !director.bSwitch_QuestionMark && !director.bSwitch_V )
			{
				string sText = WriteReports( director.ChangesFile );
				if( director.bSwitch_S || AskToApply( sText ) )
				{
					int nEvents = eventMgr.Events.Count;
					if( director.bDCOMConfig )
						director.UpdateDCOMAnonPermissions();
					director.ApplyChangesToFW();
					if( !HasNewErrors( eventMgr.Events, nEvents ) )
						eventMgr.RecordEvent( director.bChangesExist ? "WFCU_SUCCESS" : "WFCU_NOCHANGE", WFCUEventType.INFORMATIONAL );
				}
				else
				{
					eventMgr.RecordEvent( "ERR_DECLINE", WFCUEventType.WARNING );
				}
			}
			else if( director.bControlStepsSuccess && director.bSwitch_V )
			{
				eventMgr.RecordEvent( director.bChangesExist ? "WFCU_SUCCESS" : "WFCU_NOCHANGE", WFCUEventType.INFORMATIONAL );
			}

			if( bExit )
			{
				eventMgr.WriteEventsToFile();
				if( !director.bSwitch_S )
				{
					FinalMsgForm finalMsgForm = new FinalMsgForm();
					if( director.bSwitch_QuestionMark )
						finalMsgForm.SetMessageText( WFCUHelpers.GetStringFromResourceID( "ERR_HELP", "ErrorStrings" ) );
					else
						finalMsgForm.SetMessageText( WFCUHelpers.GetStringFromResourceID(
							eventMgr.eReturnCode == ErrorEnum.ERR_NOERROR ? "COMP_NO_ERROR" : "COMP_WITH_ERRORS", "GeneralStrings",
							eventMgr.sLogPathAndName ) );
					finalMsgForm.SetFileLink( eventMgr.sLogPathAndName );
					finalMsgForm.ShowDialog();
				}
				Close();
			}
		}

		/// <summary>
		/// Writes the changes as HTML and text, and the errors so far as HTML, into the log folder; returns the text.
		/// </summary>
		private string WriteReports( System.Xml.XmlDocument changesFile )
		{
			string sLogPath = WFCUHelpers.GetLogPath();
			using( FileStream fs = File.Create( sLogPath + "WFCUResultChanges.html" ) )
				WFCUHelpers.FormatWFCUasHTML( changesFile, fs );
			ArrayList errors = EventMgr.GlobalInstance.GetAllEventsOfTypeError;
			if( errors.Count > 0 )
			{
				using( FileStream fs = File.Create( sLogPath + "WFCUResultErrors.html" ) )
					WFCUHelpers.FormatErrorsAsHTML( WFCUHelpers.CreateMarkupFromErrors(
						WFCUHelpers.GetStringFromResourceID( "MSGBOX_TITLE", "ErrorStrings" ), errors ), fs );
			}
			MemoryStream ms = new MemoryStream();
			WFCUHelpers.FormatWFCUasText( changesFile, ms );
			File.WriteAllBytes( sLogPath + "WFCUResultChanges.txt", ms.ToArray() );
			return new StreamReader( ms ).ReadToEnd();
		}

		/// <summary>
		/// Shows the changes and the firewall state to set, and waits for Apply or Decline.
		/// </summary>
		private bool AskToApply( string sChanges )
		{
			m_Changes.Text = sChanges.Replace( "\r\n", "\n" ).Replace( "\n", Environment.NewLine );
			m_State.SelectedItem = FWWrapper.GlobalInstance.FirewallState;
			m_Changes.Visible = m_State.Visible = m_Apply.Visible = m_Decline.Visible = true;
			m_bAnswered = m_bAccepted = false;
			while( !m_bAnswered )
			{
				Application.DoEvents();
				Thread.Sleep( 20 );
			}
			m_Changes.Visible = m_State.Visible = m_Apply.Visible = m_Decline.Visible = false;
			if( m_bAccepted )
				Director.GlobalInstance.FirewallState = (FWState)m_State.SelectedItem;
			return m_bAccepted;
		}

		private static bool HasNewErrors( ArrayList events, int nFrom )
		{
			for( int i = nFrom; i < events.Count; i++ )
			{
				WFCUEventType type = ((Event)events[i]).WFCUEventType;
				if( type == WFCUEventType.ERROR || type == WFCUEventType.WFCU_EVENT_ERROR )
					return true;
			}
			return false;
		}
	}
}
