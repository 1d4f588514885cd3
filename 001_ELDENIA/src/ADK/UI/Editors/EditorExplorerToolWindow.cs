using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.Editors
{
	/// <summary>
	/// Explorer of the active editor: the tree of the explorer root that the edited object
	/// belongs to, built again whenever another editor becomes the active one.
	/// </summary>
	[ToolWnd("EditorExplorer", null, false)]
	public class EditorExplorerToolWindow : ExplorerToolWindowBase
	{
		[Obsolete("This constructor is for Designer purposes only. To instantiate the EditorExplorerToolWindow use any of other overloads of constructor.", true)]
		public EditorExplorerToolWindow()
		{
		}

		public EditorExplorerToolWindow(ToolWindowsServiceProvider twsp) : base(twsp)
		{
		}

		public static EditorExplorerToolWindow Instance
		{
			get { return ToolWindowsServiceProvider.Instance[typeof(EditorExplorerToolWindow)] as EditorExplorerToolWindow; }
		}

		protected override string ToolWindowName
		{
			get { return "EditorExplorer"; }
		}

		/// <summary>
		/// The root of the active editor's object (the object itself when it is a root).
		/// </summary>
		protected override BCExplorerRootBase GetExplorerRoot()
		{
			EditorWindow editor = EditorWindowsServiceProvider.Instance.ActiveEditorWindow;
			BCExplorerBase edited = editor != null ? editor.DataObject as BCExplorerBase : null;
			if (edited == null)
				return null;
			return edited as BCExplorerRootBase ?? edited.GetContextRoot();
		}

		protected override void OnLastEditorChange(StateBase state)
		{
			try
			{
				EditorWindows_LastEditorChange change = state as EditorWindows_LastEditorChange;
				if (change != null && (change.Action == EditorChangeAction.OpenDocument || change.Action == EditorChangeAction.ActivatedDocument
					|| change.Action == EditorChangeAction.ClosedDocument))
				{
					// A tree built for another root starts with no selection: the tree keeps its selected node
					// after the nodes are gone, and RefreshTree would make that object current again.
					if (RootNode == null || RootNode.SCReference != GetExplorerRoot())
						_ExplorerCtrl.NavTree.SelectedNode = null;
					RefreshTree();
				}
			}
			catch (Exception e)
			{
				CReports.ReportError(this, e);
			}
		}

		/// <summary>
		/// The object selected in the tree becomes the application's current object (as in the document explorer).
		/// </summary>
		protected override void SetStateExplorer_CurrentObject(BCBase scCurrentObject, bool noFocusRestrictions, bool forceSetState)
		{
			Application_CurrentObject current = GetStateService().GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
			if (scCurrentObject == null || (!forceSetState && current != null && current.Value != null && current.Value.ID == scCurrentObject.ID))
				return;
			Application_CurrentObject state = new Application_CurrentObject(scCurrentObject, this);
			state.IgnoreSender(this);
			GetStateService().SetState(state);
		}

		public override void DeleteObject(Object Sender, EventArgs e)
		{
			base.DeleteObject(Sender, e);
		}

		protected override DataAccessPort DataAccessDocumentPort
		{
			get { return GetDataAccessService().DocumentPort; }
		}
	}
}
