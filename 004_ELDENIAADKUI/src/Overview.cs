/*
 * Lists the services held by a CServiceManager in a details view, with disabled services shown in
 * grey. Start & Init starts the selected service at once and reloads the list. Stop only queues
 * the selected, non-disabled service and turns its row red. The queued services are stopped after
 * the dialog closes, inside the hiding ShowDialog. Only the CServiceManager constructor sets m_sm
 * and sid.
 */
#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

#endregion

namespace ELDENIA.ADK.UI
{
	/// <include file="Files.xml" path="XmlGeneralInfo/XmlAssemblyInfo" />
	public class Overview : Form
	{
		private System.Windows.Forms.ColumnHeader chServiceID;
		private System.Windows.Forms.ColumnHeader chStartupTime;
		private System.Windows.Forms.ColumnHeader chStart;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ListView lvServices;
		private System.Windows.Forms.ColumnHeader chClass;
		private System.Windows.Forms.ColumnHeader chFile;
		private System.Windows.Forms.Button btnStartInit;
		private CServiceManager m_sm;
		private Button btnStop;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Queue of services marked for stopping; LoadServicesList clears it, so a reload discards
		/// any pending stops.
		/// </summary>
		private ServiceWrapperDictionary sid;

		public Overview()
		{
			InitializeComponent();
		}

		public Overview(CServiceManager sm)
			: this()
		{
			m_sm = sm;
			sid = new ServiceWrapperDictionary();
			LoadServicesList();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			lvServices = new System.Windows.Forms.ListView();
			chServiceID = new System.Windows.Forms.ColumnHeader();
			chStartupTime = new System.Windows.Forms.ColumnHeader();
			chStart = new System.Windows.Forms.ColumnHeader();
			chClass = new System.Windows.Forms.ColumnHeader();
			chFile = new System.Windows.Forms.ColumnHeader();
			btnClose = new System.Windows.Forms.Button();
			btnStartInit = new System.Windows.Forms.Button();
			panel1 = new System.Windows.Forms.Panel();
			btnStop = new System.Windows.Forms.Button();
			panel1.SuspendLayout();
			SuspendLayout();
			//
			// lvServices
			//
			lvServices.Columns.AddRange(new System.Windows.Forms.ColumnHeader[]
			                            {chServiceID, chStartupTime, chStart, chClass, chFile});
			lvServices.Dock = System.Windows.Forms.DockStyle.Fill;
			lvServices.FullRowSelect = true;
			lvServices.HideSelection = false;
			lvServices.MultiSelect = false;
			lvServices.Name = "lvServices";
			lvServices.Size = new System.Drawing.Size(456, 181);
			lvServices.TabIndex = 0;
			lvServices.View = System.Windows.Forms.View.Details;
			//
			// chServiceID
			//
			chServiceID.Text = "Service ID";
			chServiceID.Width = 100;
			//
			// chStartupTime
			//
			chStartupTime.Text = "Startup time";
			chStartupTime.Width = 150;
			//
			// chStart
			//
			chStart.Text = "Started";
			//
			// chClass
			//
			chClass.Text = "Class";
			chClass.Width = 200;
			//
			// chFile
			//
			chFile.Text = "Assembly";
			chFile.Width = 200;
			//
			// btnClose
			//
			btnClose.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
			btnClose.Location = new System.Drawing.Point(352, 8);
			btnClose.Name = "btnClose";
			btnClose.Size = new System.Drawing.Size(96, 24);
			btnClose.TabIndex = 1;
			btnClose.Text = "Close";
			btnClose.Click += new System.EventHandler(btnClose_Click);
			//
			// btnStartInit
			//
			btnStartInit.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			btnStartInit.Location = new System.Drawing.Point(248, 8);
			btnStartInit.Name = "btnStartInit";
			btnStartInit.Size = new System.Drawing.Size(96, 24);
			btnStartInit.TabIndex = 2;
			btnStartInit.Text = "Start && Init";
			btnStartInit.Click += new System.EventHandler(btnStartInit_Click);
			//
			// panel1
			//
			panel1.Controls.AddRange(new System.Windows.Forms.Control[]
			                         {btnStop, btnClose, btnStartInit});
			panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			panel1.Location = new System.Drawing.Point(0, 181);
			panel1.Name = "panel1";
			panel1.Size = new System.Drawing.Size(456, 40);
			panel1.TabIndex = 3;
			//
			// btnStop
			//
			btnStop.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			btnStop.Location = new System.Drawing.Point(144, 8);
			btnStop.Name = "btnStop";
			btnStop.Size = new System.Drawing.Size(96, 24);
			btnStop.TabIndex = 3;
			btnStop.Text = "Stop";
			btnStop.Click += new System.EventHandler(btnStop_Click);
			//
			// Overview
			//
			AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			ClientSize = new System.Drawing.Size(456, 221);
			Controls.AddRange(new System.Windows.Forms.Control[]
			                  {lvServices, panel1});
			Name = "Overview";
			StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			Text = "Services Overview";
			panel1.ResumeLayout(false);
			ResumeLayout(false);
		}

		#endregion

		private void LoadServicesList()
		{
			sid.Clear();
			lvServices.Items.Clear();
			IServiceWrapper sw;
			string started;
			ListViewItem li;
			foreach (System.Collections.DictionaryEntry entry in m_sm.ServiceWrappers)
			{
				sw = (IServiceWrapper) entry.Value;
				// Tests the Started flag bit, so other state flags may be set alongside it; the
				// column shows "True" or "False".
				started = (false).ToString();
				if ((sw.State & ServiceState.Started) == ServiceState.Started)
					started = (true).ToString();
				li = new ListViewItem
					(new string[] { sw.ID, sw.StartupTime, started, sw.ClassName, sw.FileName });
				// The wrapper is kept on the row so the button handlers can act on the selected
				// item.
				li.Tag = sw;
				if (sw.Startup == ServiceStartup.Disabled)
					li.ForeColor = Color.Gray;
				lvServices.Items.Add(li);
			}
		}

		#region Events

		private void btnClose_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void btnStartInit_Click(object sender, System.EventArgs e)
		{
			if (lvServices.SelectedItems.Count > 0)
			{
				IServiceWrapper sw = ((IServiceWrapper) lvServices.SelectedItems[0].Tag);
				try
				{
					sw.StartService();
				}
				catch (Exception ex)
				{
					// A start failure is reported and the list is still reloaded below.
					CReports.ReportError(ex);
				}
			}
			// Runs even with nothing selected, which also empties the pending-stop queue.
			LoadServicesList();
		}

		private void btnStop_Click(object sender, System.EventArgs e)
		{
			if (lvServices.SelectedItems.Count > 0)
			{
				IServiceWrapper sw = ((IServiceWrapper) lvServices.SelectedItems[0].Tag);
				if (sw.Startup != ServiceStartup.Disabled)
				{
					sid.Add(sw);
					lvServices.SelectedItems[0].ForeColor = Color.Red;
				}
			}
		}

		/// <summary>
		/// Because this hides rather than overrides the base method, only calls made through an
		/// Overview reference stop the queued services.
		/// </summary>
		public new DialogResult ShowDialog()
		{
			DialogResult res = base.ShowDialog();
			_StopServices();
			return res;
		}

		#endregion

		/// <summary>
		/// Each failed stop is reported and the loop moves on to the next service; the queue is
		/// emptied afterwards.
		/// </summary>
		private void _StopServices()
		{
			foreach (System.Collections.DictionaryEntry entry in sid)
			{
				try
				{
					((IServiceWrapper) entry.Value).StopService();
				}
				catch (Exception ex)
				{
					CReports.ReportError(ex);
				}
			}
			sid.Clear();
		}
	}
}
