using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Tool window that shows trace output in a text box.
	/// </summary>
	[Debug]
	[ToolWnd("Trace")]
	public class TraceControl : ToolWindow
	{
		internal TextBox TBLog;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		// Trace - listener
		internal ECTraceListener _TraceListener ;

		public TraceControl(ToolWindowsServiceProvider twsp) : 
			base(twsp)
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			
			// Logging starts as soon as the window is built and lasts until it is disposed.
			this._TraceListener = new ECTraceListener("EcTraceListener", this) ;
			this._TraceListener.StartLogging() ;
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.TBLog = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// TBLog
			// 
			this.TBLog.AcceptsReturn = true;
			this.TBLog.AcceptsTab = true;
			this.TBLog.Dock = System.Windows.Forms.DockStyle.Fill;
			this.TBLog.HideSelection = false;
			this.TBLog.MaxLength = 0;
			this.TBLog.Multiline = true;
			this.TBLog.Name = "TBLog";
			this.TBLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.TBLog.Size = new System.Drawing.Size(200, 320);
			this.TBLog.TabIndex = 0;
			this.TBLog.Text = "";
			this.TBLog.WordWrap = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.TBLog});
			this.Name = "TraceControl";
			this.Size = new System.Drawing.Size(200, 320);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			// Trace - remove all the handlers, so our 'reference' gets dropped for garbage collection
			if( this._TraceListener != null)
			{
				// Runs even when disposing is false, so the listener's handlers are always
				// removed.
				this._TraceListener.StopLogging() ;
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Caption and display name come from the resource strings "TraceTW.Caption" and
		/// "TraceTW.DisplayName".
		/// </summary>
		protected override void InitializeCulture() 
		{
			this.Caption = this.ResManager.GetString("TraceTW.Caption");
			this.DisplayName = this.ResManager.GetString("TraceTW.DisplayName");

		}//PGWBase InitializeCulture

		/// <summary>
		/// The log text box is the only control in the active set.
		/// </summary>
		protected override IEnumerable<Control> ProvideActiveControlSet() 
		{
			yield return this.TBLog;
		}//PGWBase ProvideActiveControlSet

		
	}
}
