/*
 * Shows the integration port's document tree in a tool window, keeps the shared current object in
 * step with the tree's selection, and follows document loads. The constructor builds and expands
 * the tree and subscribes to the "Application_CurrentObject" state, and Dispose removes that
 * subscription. When a document loads, OnDocumentLoadedHandler rebuilds the tree if its root no
 * longer matches the port's document root, then selects the node whose file path equals the loaded
 * document's full name. RefreshTree reloads data and rebuilds the tree while keeping expanded
 * nodes and the current object. DocumentLoadedStateRule forwards applied states to the registered
 * window instance.
 */
namespace ELDENIA.ADK.UI.ToolWindows
{
	#region using

	using System;
	using System.IO;
	using System.Windows.Forms;
	using System.Xml.Serialization;
	using ADK.UI.BusinessClasses;
	using ADK.UI.CustomEditors;
	using ADK.UI.RenderClasses;
	using ADK.UI.Registration;
	using ADK.UI.Services;
	using ADK.UI.States;
	using ADK.UI;
	
	#endregion
	
	/// <summary>
	/// Registers the window under "SolutionExplorer" with Ctrl+Shift+S; ToolWindowName returns the
	/// same name.
	/// </summary>
	[ToolWnd("SolutionExplorer", false, Shortcut.CtrlShiftS)]
	public class SolutionExplorerToolWindow : ExplorerToolWindowBase
	{
		/// <summary>
		/// The obsolete flag is set to error, so any code that calls this parameterless constructor
		/// fails to compile.
		/// </summary>
		[Obsolete("This constructor is for Designer purposes only. To instantiate the ExplorerToolWindow use any of other overloads of constructor.", true)]
		public SolutionExplorerToolWindow():
			base()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		
		public SolutionExplorerToolWindow(ToolWindowsServiceProvider twsp):
			base(twsp)
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			_explorerToolbar.Visible = true;
			
			// The tree must exist before RootNode is read below; with no root, nothing is
			// expanded.
			InitializeTree();
			
			if (RootNode != null)
				RootNode.ExpandAll();

			// Dispose unsubscribes with the same handler method and key, so both places must
			// change together.
			GetStateService().SubscribeState(new StateChangeHandler(OnCurrentObjectChangedHandler), "Application_CurrentObject");
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		override protected void Dispose(bool disposing)
		{
            if (disposing)
            {
                // Failures while disposing or unsubscribing go to the trace instead of
                // propagating, so base.Dispose still runs.
                try
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }

                    CStateServiceProvider ssp = GetStateService();
                    // A new delegate to the same method on the same instance compares equal to the
                    // subscribed one, so it removes it.
                    ssp.UnsubscribeState(new StateChangeHandler(OnCurrentObjectChangedHandler), "Application_CurrentObject");
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Trace.WriteLine(ex);
                }
            }

            base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
		}
		#endregion
		
		protected override string ToolWindowName
		{
			get { return "SolutionExplorer"; }
		}

		public static SolutionExplorerToolWindow Instance
		{
			get
			{
				// Returns null when the registry has no entry for this type or the entry is
				// another type.
				return ToolWindowsServiceProvider.Instance[typeof(SolutionExplorerToolWindow)] as SolutionExplorerToolWindow;
			}
		}

		protected override void SetStateExplorer_CurrentObject(BCBase scCurrentObject, bool noFocusRestrictions, bool forceSetState)
        {
            base.SetStateExplorer_CurrentObject(scCurrentObject, noFocusRestrictions, forceSetState);
			
			// Publishes only when forced, when no current-object state exists, or when its value
			// differs; for example, with forceSetState false and the same object already stored,
			// nothing is published.
			bool setState = forceSetState;
            CStateServiceProvider sp = GetStateService();
			
			if (!forceSetState)
			{
				Application_CurrentObject cco = sp.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
				
				if (cco != null)
				{
					if (cco.Value != scCurrentObject)
						setState = true;
				}
				else
					setState = true;
			}

			if (setState)
				sp.SetState(new Application_CurrentObject( scCurrentObject, this ));
        }
		
		public void DeleteDocument(Object sender, EventArgs e)
		{
			DeleteObject(sender, e);
		}

		/// <summary>
		/// Passes false as the extra argument, and reports errors through CReports instead of
		/// throwing them back to the menu or toolbar sender.
		/// </summary>
		public override void DeleteObject(object sender, System.EventArgs e)
		{
			try
			{
				base.DeleteObject(sender, e, false);
			}
			catch (Exception ex)
			{
				CReports.ReportError(ex);
			}
		}

		public void EditDocumentName(object sender, EventArgs e)
		{
            EditObjectName();
		}
		
		internal override bool BeforeRenameObject(ExplorerNodeRenameEventArgs e)
		{
			// Returning false vetoes the rename, so read-only windows keep their names.
			return !IsReadOnly;
		}

		internal override void AfterRenameObject(ExplorerNodeRenameEventArgs e)
		{
		}
		
		public void RenameDocument(Object Sender,EventArgs e)
		{
			EditObjectName();
		}

		public void ExcludeDocument(Object Sender, EventArgs e)
		{
			try
			{
				if ( _ExplorerCtrl.CurrentNode != null )
				{
					RCBase oDocNode = _ExplorerCtrl.CurrentNode;
					
					if ( oDocNode != null )
					{
						BCDocumentBase oDocument = oDocNode.SCReference as BCDocumentBase;
						
						// Short-circuit order: Exclude runs only after ExcludeValidation passes,
						// and the tree is refreshed only if Exclude reports success.
						if ( oDocument != null && oDocument.ExcludeValidation() && oDocument.Exclude() )
						{
							SetStateDataAccess_Dirty();
							// Updating from the root refreshes the whole tree after the exclusion.
							RootNode.UpdateNode( true );
						}
					}
				}
			}
			catch(Exception ex)
			{
				CReports.ReportError(this, ex);
			}
		}

		public void InsertDocument( object sender, EventArgs e)
		{
			InsertObject(sender, e);
		}

		public override void InsertObject(object sender, System.EventArgs e)
		{
			InsertObject(sender, e, false);
		}
		
		public bool IsExcludeEnabled()
		{
			BCDocumentBase scCurrentObject = this.CurrentObject as BCDocumentBase;
			
            // False when nothing is selected or the selection is not a document.
            return (scCurrentObject != null && scCurrentObject.IsExcludeEnabled);
		}
		
		public string GetExcludeCommandToolTip()
		{
			BCDocumentBase scCurrentObject = this.CurrentObject as BCDocumentBase;
			
			if (scCurrentObject != null)
                return scCurrentObject.ExcludeCommandToolTip;
				
            // Null means there is no tooltip when the selection is not a document.
            return null;
		}

		protected override BCExplorerRootBase GetExplorerRoot()
		{
			return GetDataAccessService().IntegrationPort.DocumentRoot;
		}

		protected override void SetStateDataAccess_Dirty()
		{
		}

		protected override DataAccessPort GetDataAccessPort()
		{
			return GetDataAccessService().IntegrationPort;
		}

		internal override void SetExplorerLayout(string strList)
		{
			string docFullName = GetDataAccessService().DocumentPort.DocumentFullName;

			// A saved layout is applied only while no document is loaded, that is, while the full
			// name is null or empty.
			if (docFullName == null || docFullName == "")
				base.SetExplorerLayout(strList);
		}

		private RCBase SearchTreeNodeRecursiveByDocName(string searchedNodeDocumentName)
		{
			// Starts the search at the control's root and returns null when the tree has no root.
			RCBase rootNode = _ExplorerCtrl.RootNode;

			if (RootNode != null)
				return SearchTreeNodeRecursiveByDocName(searchedNodeDocumentName, rootNode);
			
			return null;
		}

		/// <summary>
		/// Depth-first search that checks the node's own file path before its children, in order,
		/// and returns the first match. The string == compares case-sensitively, so "C:\a.x" does
		/// not match "c:\a.x".
		/// </summary>
		private RCBase SearchTreeNodeRecursiveByDocName(string searchedNodeDocumentName, RCBase rootNode)
		{
			if (rootNode == null)
				return null;

			BCDocumentBase bcDocument = rootNode.SCReference as BCDocumentBase;
			
			if (bcDocument != null)
			{
				FileInfo fInfo = bcDocument.File;

				if (fInfo != null && fInfo.FullName == searchedNodeDocumentName)
					return rootNode;
			}

			RCBase treeNode = null;
			foreach (RCBase refRCNode in rootNode.Nodes)
			{
				treeNode = SearchTreeNodeRecursiveByDocName(searchedNodeDocumentName, refRCNode );
				
				if (treeNode != null)
					break;
			}

			return treeNode;
		}

		internal override void _ExplorerCtrl_ExplorerTreeBeforeContextMenuPopup(object sender, ExplorerTreeContextMenuEventArgs e)
		{
		}

		protected override void OnDocumentLoadedHandler(StateBase State)
		{
            try
            {
                // States other than DataAccess_DocumentLoaded are ignored.
                if ((State as DataAccess_DocumentLoaded) != null)
                {
                    // Rebuilds when the root is missing, has no object, is invalid, or is no
                    // longer the port's document root.
                    if (RootNode == null || RootNode.SCReference == null || !RootNode.SCReference.IsStatusValid || RootNode.SCReference != GetDataAccessPort().DocumentRoot)
                    {
                        // ha cambiado el contenido del explorador due to changing document
                        RefreshTree();
                    }

                    string docFullName = GetDataAccessService().DocumentPort.DocumentFullName;

                    if (docFullName != null && docFullName != "")
                    {
                        // When no node matches, the current node stays as it was.
                        RCBase explRenderNode = SearchTreeNodeRecursiveByDocName(docFullName);

                        if (explRenderNode != null)
                            CurrentNodeID = explRenderNode.ID;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are reported rather than thrown, so state dispatch is not interrupted.
                CReports.ReportError(this, ex);
            }
		}
		
		class DocumentLoadedStateRule : StateRuleBase
		{
			SolutionExplorerToolWindow _explorer;

			public DocumentLoadedStateRule(string packageId, int priority) : base(packageId, priority)
			{
			}

			public override RuleResult Apply(ref StateBase newState)
			{
				try
				{
					// The window is looked up on the first Apply and then cached, and a failed
					// lookup is swallowed.
					if (_explorer == null)
						_explorer = SolutionExplorerToolWindow.Instance;
				}
				catch
				{
				}

				if (_explorer != null)
					_explorer.OnDocumentLoadedHandler(newState);

				// Returns Updated whether or not a window was found or the state was a load.
				return RuleResult.Updated;
			}
		}

		protected override DataAccessPort DataAccessDocumentPort
		{
			get { return GetDataAccessService().IntegrationPort; } 
		}
		
		public override void RefreshTree()
		{
			BCExplorerBase scCurrentObject = null;
			string[] nodeIDs = null;
			string nodeID = null;
			
			// Selection, expanded nodes and root ID are captured only when a tree already exists.
			if ( RootNode != null )
			{
				scCurrentObject = CurrentObject;
				nodeIDs = _ExplorerCtrl.ExpandedNodesIDs;
				nodeID = RootNode.ID;
			}
			
			DataAccessPort oPort = GetDataAccessPort();
			
			// Data is reloaded only for integration ports that have document management.
			if( oPort is IntegrationDataAccessPort && oPort.DocumentManagement != null )
			{
				((IntegrationDataAccessPort)oPort).ReloadData();
			}
			
			InitializeTree();
			
			// Restore node open state
			if (nodeIDs != null && RootNode != null && RootNode.ID == nodeID)
			{
				// Expansion is restored only when the rebuilt root keeps its old ID; otherwise,
				// for example on the first build, every node is expanded.
				_ExplorerCtrl.ExpandedNodesIDs = nodeIDs;
			}
			else if ( RootNode != null )
			{
				RootNode.ExpandAll();
			}

			// Restore current object
			if ( (CurrentObject != scCurrentObject) )
			{
				// Assigning the saved object restores the selection that the rebuild lost.
				CurrentObject = scCurrentObject;
			}
			else
			{
				// When the object survived the rebuild, its state is still re-sent so subscribers
				// see it.
				SetStateExplorer_CurrentObject( CurrentObject );
			}
		}
	}
}
