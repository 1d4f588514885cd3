/*
 * A tool window that shows a cross-reference tree for one business object. The object comes from
 * the state service, either from the "CrossRefs_CurrentObject" state or, when the window becomes
 * visible, from the application's current-object state. Each assignment to CurrentObject checks
 * the object, updates the caption and reloads the XRefTree. Data-modification states also trigger
 * reloads, but a modification made while a transaction is running is skipped; one reload happens
 * when the transaction state turns false. While the window is hidden, the handlers ignore all
 * changes and the current object is cleared. Dispose removes the subscriptions made in the
 * constructor.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.CrossReferenceServices;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Cross references related to the application object model
	/// </summary>
	[ToolWndAttribute("CrossReferences", false, Shortcut.CtrlShiftR)]
	public class CrossReferencesToolControl : ToolWindow
	{
		#region properties
		/// <summary>
		/// Translated name loaded in InitializeCulture, used alone or as the caption prefix.
		/// </summary>
		private string cDisplayName;					// translated display name

		/// <summary>
		/// Written only by the CurrentObject setter, so it holds either null or an object that
		/// passed the setter's checks.
		/// </summary>
		BCObjectBase _currentObject = null;
		/// <summary>
		/// sets the current object 
		/// </summary>
		private BCObjectBase CurrentObject
		{
			get
			{
				return _currentObject;
			}
			set
			{
				// A null value, an object the tree reports as corrupted, or a missing document
				// root all store null instead. Every assignment, even of the same object, reloads
				// the tree, and DataAccessObjectModifiedHandler relies on this to force a refresh.
				if(value != null && !IsSeriouslyCorrupted(value) && 
					((DataAccessPort)CDataAccessServiceProvider.Instance.DocumentPort).DocumentRoot != null)
					_currentObject = value;
				else
					_currentObject = null;

				OnCurrentObjectChange();
			}
		}

		protected CStateServiceProvider			m_state;
		protected CDataAccessServiceProvider 	m_dataaccess;

		private UndefinedXRefTarget	m_undefinedCRS = null;

		/// <summary>
		///  return true if the data objects is not surely invalid
		///  this can happen if XRefTargetBase constructor or some its part
		///  (e.g. XRefTarget itself) has thrown an exception inside
		///  the constructor, which terminates the object creation process
		/// </summary>
		private bool IsSeriouslyCorrupted(BCObjectBase scObj)
		{
			// Delegates to the tree, so _ReferenceTree must already exist when this is called.
			return _ReferenceTree.IsSeriouslyCorrupted(scObj);
		}
		#endregion

		#region Base 

		public CrossReferencesToolControl(ToolWindowsServiceProvider twsp) : base(twsp)
		{
			// This creates _ReferenceTree, which must happen before anything assigns
			// CurrentObject, because the setter and the reload both use the tree.
			InitializeComponent();
			InitializeComponentTree();

			m_state = CStateServiceProvider.Instance as CStateServiceProvider;
			m_dataaccess = CDataAccessServiceProvider.Instance as CDataAccessServiceProvider;

			m_undefinedCRS = new UndefinedXRefTarget();

			InitializeTool();
			
			// Showing the window loads the application's current object, and hiding it clears the
			// tree.
			ToolVisibleChanged +=new EventHandler(CrossReferencesToolControl_ToolVisibleChanged);
		
			// subscribe for a user doubleclick on the lowest level, hence the included cross-ref objects
			m_state.SubscribeState(new StateChangeHandler(XRefsCurrentObjectHandler), "CrossRefs_CurrentObject", true);

			// The transaction subscription below is what lets this handler skip modifications made
			// inside a transaction without losing the final refresh.
			m_state.SubscribeState(new StateChangeHandler(DataAccessObjectModifiedHandler), "DataAccess_ObjectModified", true);
			m_state.SubscribeState(new StateChangeHandler(State_DataAccessObjectModifiedTransaction), "DataAccess_ObjectModifiedTransaction", false);
		}

		#region Component Designer generated code

		private ELDENIA.ADK.UI.ToolWindows.ReferentTabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.ListView listView1;
		private XRefTree _ReferenceTree;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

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

				// Removes the three subscriptions made in the constructor so the state service
				// stops calling handlers on a disposed control.
				m_state.UnsubscribeState(new StateChangeHandler(XRefsCurrentObjectHandler), "CrossRefs_CurrentObject");
				m_state.UnsubscribeState(new StateChangeHandler(DataAccessObjectModifiedHandler), "DataAccess_ObjectModified");
				m_state.UnsubscribeState(new StateChangeHandler(State_DataAccessObjectModifiedTransaction), "DataAccess_ObjectModifiedTransaction");
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this._ReferenceTree = new XRefTree();
			this.SuspendLayout();
			// 
			// _ReferenceTree
			// 
			this._ReferenceTree.Dock = System.Windows.Forms.DockStyle.Fill;
			this._ReferenceTree.ImageIndex = -1;
			this._ReferenceTree.Location = new System.Drawing.Point(0, 0);
			this._ReferenceTree.Name = "_ReferenceTree";
			this._ReferenceTree.SelectedImageIndex = -1;
			this._ReferenceTree.ShowRootLines = false;
			this._ReferenceTree.Size = new System.Drawing.Size(280, 408);
			this._ReferenceTree.TabIndex = 0;
			// 
			// CrossReferencesToolControl
			// 
			this.Controls.Add(this._ReferenceTree);
			this.Name = "CrossReferencesToolControl";
			this.Size = new System.Drawing.Size(280, 408);
			this.ResumeLayout(false);

		}
		#endregion

		private void InitializeComponentTree()
		{
		}

		/// <summary>
		/// tabControl1 and its test controls are created only here, so ShowReferenceService needs
		/// this method to have run first.
		/// </summary>
		private void InitializeComponentTable()
		{
			this.tabControl1 = new ReferentTabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.listView1 = new System.Windows.Forms.ListView();
			this.button2 = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.button1 = new System.Windows.Forms.Button();
			this.tabControl1.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControl1
			// 
			this.tabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom;
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tabControl1.Location = new System.Drawing.Point(0, 0);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(200, 392);
			this.tabControl1.TabIndex = 3;
			this.tabControl1.Visible = false;
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.listView1);
			this.tabPage1.Controls.Add(this.button2);
			this.tabPage1.Controls.Add(this.label1);
			this.tabPage1.Controls.Add(this.button1);
			this.tabPage1.Location = new System.Drawing.Point(4, 4);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Size = new System.Drawing.Size(192, 366);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "testPage";
			// 
			// listView1
			// 
			this.listView1.Location = new System.Drawing.Point(24, 88);
			this.listView1.Name = "listView1";
			this.listView1.Size = new System.Drawing.Size(72, 120);
			this.listView1.TabIndex = 6;
			// 
			// button2
			// 
			this.button2.Location = new System.Drawing.Point(76, 8);
			this.button2.Name = "button2";
			this.button2.Size = new System.Drawing.Size(64, 24);
			this.button2.TabIndex = 5;
			this.button2.Text = "CAAS";
			this.button2.Click += new System.EventHandler(this.button2_Click);
			// 
			// label1
			// 
			this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(238)));
			this.label1.Location = new System.Drawing.Point(4, 40);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(184, 24);
			this.label1.TabIndex = 4;
			this.label1.Text = "label1";
			// 
			// button1
			// 
			this.button1.Location = new System.Drawing.Point(4, 8);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(64, 24);
			this.button1.TabIndex = 3;
			this.button1.Text = "Test CRS";
			this.button1.Click += new System.EventHandler(this.button1_Click);
			// 
			// CrossReferencesToolControl
			// 
			this.Caption = "Cross References";
			this.Controls.Add(this.tabControl1);
			this.DisplayName = "Cross References";
			this.Name = "CrossReferencesToolControl";
			this.Size = new System.Drawing.Size(200, 392);
			this.tabControl1.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.ResumeLayout(false);
			// Starts the referent tab control with no pages; ShowReferenceService fills them.
			tabControl1.ReferentPages.Clear();
		}

		/// <summary>
		/// Initializes this tool
		/// </summary>
		protected void InitializeTool()
		{
		}

		/// <summary>
		/// gives the display name of the plugin
		/// </summary>
		protected override void InitializeCulture()
		{
			cDisplayName = ResManager.GetString("CRT.DisplayName");
			DisplayName = cDisplayName;

			// Reloading here makes the caption pick up the translated name.
			OnCurrentObjectChange();
		}

		/// <summary>
		/// actualises the current xref-list
		/// </summary>
		protected virtual void OnCurrentObjectChange()
		{
			// The caption is set before the load, so it is correct even if loading fails.
			UpdateCaption();

            // Load failures are reported rather than thrown, so a state-change handler calling
            // this is not aborted.
            try
            {
	            _ReferenceTree.LoadTree(this.CurrentObject);
			}
			catch(Exception err)
			{
				CReports.ReportError(err);
			}
		}

		private void ShowReferenceService(XRefTargetBase refs)
		{
			tabControl1.SuspendLayout();
			tabControl1.ReferentPages.Clear();

			// For a target with no referent IDs, GetReferents returns an empty array and no page
			// is added. If IDs exist but none yields a referent, it returns one
			// no-cross-references placeholder.
			XReferentBase[] referenceS = refs.GetReferents();
			foreach(XReferentBase referenceS_ in referenceS)
			{
				tabControl1.AddReferentService(referenceS_);
			}
			
			tabControl1.ResumeLayout(true);
		}
		private void UpdateCaption()
		{
			// For example, display name "Cross References" and object name "Pump" give the caption
			// "Cross References - Pump".
			if(CurrentObject != null && !IsSeriouslyCorrupted(CurrentObject))
				Caption = cDisplayName + " - " + CurrentObject.Name;
			else
				Caption = cDisplayName;
		}
		#endregion

		#region Event Handling

		/// <summary>
		/// handling of the CurrentObjectsChanged notifications
		/// </summary>
		/// <param name="state"></param>
		private void XRefsCurrentObjectHandler(StateBase state)
		{
			// Changes arriving while hidden are dropped; the visibility handler takes the
			// application's current object when the window is shown again.
			if(IsToolVisible)
			{
				StateBusinessClass state1 = state as StateBusinessClass;
				if (state1 != null)
					CurrentObject = state1.Value as BCObjectBase;
				else
				{
					// Checking first avoids an extra tree reload when nothing is selected already.
					if (CurrentObject != null) 
						CurrentObject = null; 
				}
			}
		}

		/// <summary>
		/// reacts to changes on the Dataaccess-Objects by updating the tool
		/// </summary>
		private void DataAccessObjectModifiedHandler(StateBase state)
		{
			if(!IsToolVisible)
				return;

            // A true transaction state means a transaction is still running, so per-object
            // refreshes are skipped until State_DataAccessObjectModifiedTransaction sees the state
            // turn false.
            DataAccess_ObjectModifiedTransaction state0 =
                (DataAccess_ObjectModifiedTransaction)CStateServiceProvider.Instance.GetState(typeof(DataAccess_ObjectModifiedTransaction));
            if( null != state0 && state0.Value )
                return; // dont update at the end of every transaction

			DataAccess_ObjectModified state2 = state as DataAccess_ObjectModified;
			// A refresh needs a loaded tree with a root node and a modified object to compare
			// against.
			if(state2 != null && _ReferenceTree.Nodes.Count > 0 && state2.Value != null)
			{
                XRefTreeNode rootNode = _ReferenceTree.Nodes[0] as XRefTreeNode;

				if (rootNode != null)
				{
					// just refresh the current view
					if (state2.Type == ModificationType.ChangeData &&
						rootNode.XRefDataObject.ID == state2.Value.ID)
					{
						// A data change on the root object itself goes back through the setter, so
						// the object is checked again (and may become null) before the reload. Any
						// other modification just reloads the tree for the unchanged object.
						CurrentObject = CurrentObject;
					}
					else
						// refresh the tree
						OnCurrentObjectChange();
				}
			}
		}

		private void State_DataAccessObjectModifiedTransaction(StateBase state)
		{
			if(!IsToolVisible)
				return;

			DataAccess_ObjectModifiedTransaction state0 = state as DataAccess_ObjectModifiedTransaction;
			// A missing state or a false value means the transaction ended, so the tree is
			// reloaded once for all its changes.
			if(state0 == null || !state0.Value)
				OnCurrentObjectChange();
		}

		private void button1_Click(object sender, System.EventArgs e)
		{
		}

		private void button2_Click(object sender, System.EventArgs e)
		{
		}

		private void CrossReferencesToolControl_ToolVisibleChanged(object sender, System.EventArgs e)
		{
			if(IsToolVisible)
			{
				// The application current-object state is used here, not
				// "CrossRefs_CurrentObject"; if it is not a business-class state, the current
				// object stays unchanged.
				StateBase st = CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject));
				StateBusinessClass state = st as StateBusinessClass;
				if(state != null)
					CurrentObject = state.Value as BCObjectBase;
			}
			else
				CurrentObject = null;
		}
		#endregion
	}
}
