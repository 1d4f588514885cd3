/*
 * Shows the loaded document's object tree in a dockable explorer window and keeps it in step with
 * the application's state service. The tree root and the data port both come from the data access
 * service's document port. The window subscribes to the Application_CurrentObject state when
 * constructed and unsubscribes when disposed. A nested rule for the DataAccess_DocumentLoaded
 * state passes that state to the registered window instance. Selection changes are published back
 * as a new Application_CurrentObject state, and editor change notifications refresh the matching
 * tree nodes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ELDENIA.TypeConverters;
using ELDENIA.Actions;
using ELDENIA.ADK.UI.Command;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Dialogs;
using ELDENIA.ADK.Data.Registration;


using Core = ELDENIA.ADK.UI.Core;
using ELDENIA.ADK.UI.Core.Data;

using Application = ELDENIA.ADK.UI.Core.Application;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ApplicationObjects;
using ELDENIA.ADK.UI.RenderClasses;
using rs = ELDENIA.ADK.UI.CResourceServices;

namespace ELDENIA.ADK.UI.ToolWindows
{
  [ToolWnd("Explorer", false, Shortcut.CtrlShiftX)]
  public class DocumentExplorerToolWindow : ExplorerToolWindowBase
  {

    /// <summary>
    /// Because the Obsolete attribute is marked as an error, any compiled call to this constructor
    /// fails, so runtime code must use the overload that takes the service provider.
    /// </summary>
    [Obsolete("This constructor is for Designer purposes only. To instantiate the ExplorerToolWindow use any of other overloads of constructor.", true)]
    public DocumentExplorerToolWindow()
    {
      InitializeComponent();
    }

    public DocumentExplorerToolWindow(ToolWindowsServiceProvider twsp) : base(twsp)
    {
      InitializeComponent();

      // Subscribe to Application_CurrentObject state.
      // So each time the Application_CurrentObject state is changed,
      // the OnCurrentObjectChangedHandler() event handler will be notified.
      GetStateService().SubscribeState(new StateChangeHandler(OnCurrentObjectChangedHandler), "Application_CurrentObject");
    }

    /// <summary>
    /// Any exception while releasing components or unsubscribing is swallowed, so base.Dispose is
    /// still reached.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        try
        {
          if (components != null)
          {
            components.Dispose();
          }

          // A new delegate for the same method on the same instance compares equal to the one
          // created in the constructor, because .NET delegate equality checks method and target.
          GetStateService().UnsubscribeState(new StateChangeHandler(OnCurrentObjectChangedHandler), "Application_CurrentObject");


        }
        catch (Exception) { }
      }

      // This runs for both values of disposing, so the base class always gets its cleanup call.
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
    }

    //
    //inherited functions / properties for internal use

    protected override string ToolWindowName
    {
      get
      {
        return "DocumentExplorer";
      }
    }

    public static DocumentExplorerToolWindow Instance
    {
      get
      {
        // The provider is indexed by window type, and the 'as' cast yields null when no entry of
        // this type is returned.
        return ToolWindowsServiceProvider.Instance[typeof(DocumentExplorerToolWindow)] as DocumentExplorerToolWindow;
      }
    }

    /// <summary>
    /// Registers this rule for the DataAccess_DocumentLoaded state with priority 51.
    /// </summary>
    [StateRule("DataAccess_DocumentLoaded", 51)]
    class DocumentLoadedStateRule : StateRuleBase
    {
      /// <summary>
      /// The window is cached once found, so the provider is not searched again on later loads.
      /// </summary>
      DocumentExplorerToolWindow _explorer;

      public DocumentLoadedStateRule(string packageId, int priority) : base(packageId, priority) { }

      public override RuleResult Apply(ref StateBase newState)
      {
        try
        {
          // If the lookup throws or finds nothing, the field stays null and the next Apply call
          // tries again.
          if (_explorer == null)
            _explorer = DocumentExplorerToolWindow.Instance;
        }
        catch { }

        if (_explorer != null)
          _explorer.OnDocumentLoadedHandler(newState);

        // Ok is returned whether or not a window was found, so a missing explorer never blocks the
        // state change.
        return RuleResult.Ok;
      }

    }

    protected override void SetStateExplorer_CurrentObject(BCBase scCurrentObject, bool noFocusRestrictions, bool forceSetState)
    {
      try
      {

        bool raiseStateChanged = true; //nechceme raise ziadnu, ak je Value == null 

        StateBusinessClass sbc;
        CStateServiceProvider ssp = GetStateService();

        // Example: if the current state holds an object with ID 7 and scCurrentObject also has ID
        // 7, nothing is published. If the state has no value and null is passed, nothing is
        // published either. forceSetState skips both checks.
        if (!forceSetState)
        {
          sbc = ssp.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
          if (sbc != null && sbc.Value != null)
          {
            if (scCurrentObject != null && sbc.Value.ID == scCurrentObject.ID)
            {
              raiseStateChanged = false;
            }
          }
          else if (scCurrentObject == null)
          {
            raiseStateChanged = false;
          }
        }

        if (raiseStateChanged)
        {
          // This window is passed as the sender and is also marked as a sender to ignore before
          // the state is set.
          Application_CurrentObject ac = new Application_CurrentObject(scCurrentObject, this);
          ac.IgnoreSender(this);
          ssp.SetState(ac);
        }
      }
      catch (Exception e)
      {
        // Errors are reported but not rethrown, so a failed state update does not reach the
        // caller.
        CReports.ReportError(e);
      }
    }
    
    public override void DeleteObject(Object Sender, EventArgs e)
    {
      base.DeleteObject(Sender, e);
    }
    /// <summary>
    /// The (Object, EventArgs) signature lets this be attached as an event handler. Both arguments
    /// are ignored.
    /// </summary>
    public void EditObjectName(Object Sender, EventArgs e)
    {
      base.EditObjectName();
    }

    protected override BCExplorerRootBase GetExplorerRoot()
    {
      return GetDataAccessService().DocumentPort.DocumentRoot;
    }

    /// <summary>
    /// Each editor action refreshes tree nodes that are found by ID. An unknown action or a state
    /// of another type does nothing.
    /// </summary>
    protected override void OnLastEditorChange(StateBase state)
    {
      try
      {
        EditorWindows_LastEditorChange ewsa = state as EditorWindows_LastEditorChange;

        if (ewsa != null)
        {
          switch (ewsa.Action)
          {

            // The node is refreshed in full. A node still marked Inserted is then collapsed again.
            case EditorChangeAction.Changing:
              {
                if (ewsa.Data != null)
                {
                  RCBase node = SearchTreeNodeRecursive(ewsa.Data.ID);
                  if (node != null)
                  {
                    node.UpdateNode();
                    if (node.NodeEditState == RCNodeEditStates.Inserted)
                      node.Collapse();
                  }
                }
              }
              break;

            // If the new object has no node yet, the whole tree is refreshed from the root.
            case EditorChangeAction.New:
              {
                BCExplorerBase nsar = ewsa.Data as BCExplorerBase;
                if (nsar != null)
                {
                  RCBase node;
                  node = SearchTreeNodeRecursive(nsar.ID);

                  if (node != null)
                  {
                    //treba updatnut aj parenta, aby bol otvoreny
                    if (node.NodeEditState == RCNodeEditStates.Inserted)
                      node.UpdateNode();
                    else
                      node.UpdateNode(false);
                  }
                  else
                  {
                    //pretoze je bug, ze parent nema Open=true, ak neobsahoval nic, tak sa uz updatol
                    RootNode.UpdateNode();
                  }
                }
              }
              break;

            // Only the current node ID is moved here. The node itself is not refreshed.
            case EditorChangeAction.Changed:
              {
                if (ewsa.Data != null)
                {
                  RCBase node = SearchTreeNodeRecursive(ewsa.Data.ID);
                  if (node != null)
                  {
                    CurrentNodeID = node.SCReference.ID;
                  }
                }

              }
              break;

            // Both the old and the new IDs are searched for. The new node is refreshed only when a
            // node for the old ID exists.
            case EditorChangeAction.ChangedName:
              {
                RCBase Node = null;
                RCBase NewNode = null;
                if (ewsa.OldData != null)
                  Node = SearchTreeNodeRecursive(ewsa.OldData.ID);
                if (ewsa.Data != null)
                  NewNode = SearchTreeNodeRecursive(ewsa.Data.ID);

                if (Node != null)
                {
                  if (Node.NodeEditState == RCNodeEditStates.Inserted)
                    Node.UpdateNode();
                  else
                    Node.UpdateNode(false);
                  if (NewNode != null)
                  {
                    NewNode.UpdateNode();
                    if (NewNode.NodeEditState == RCNodeEditStates.Inserted)
                      NewNode.Collapse();
                  }
                }
                else
                {
                  //pretoze je bug, ze parent nema Open=true, ak neobsahoval nic, tak sa uz updatol
                  RootNode.UpdateNode();
                }
              }
              break;

          }
        }
      }
      catch (Exception e)
      {
        // This window is passed as the error source.
        CReports.ReportError(this, e);
      }
    }

    protected override DataAccessPort DataAccessDocumentPort
    {
      // This is the same port whose DocumentRoot GetExplorerRoot returns.
      get { return GetDataAccessService().DocumentPort; }
    }
  }
}
