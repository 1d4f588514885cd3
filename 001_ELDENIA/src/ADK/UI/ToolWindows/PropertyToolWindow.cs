using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.Layout;
using System.Xml.XPath;

using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.ToolWindows
{
  /// <summary>
  /// ToolWindow class for properties by using the PropertyGrid control in a ToolWindow.
  /// </summary>
	[ToolWnd(KEY, false, Shortcut.CtrlShiftP)]
  public class PropertyToolWindow : ToolWindow
	{
		#region Members and constants
		/// <summary>
		/// Caption of the tool window.
		/// </summary>
		public const string KEY = "Properties";

		/// <summary>
		/// String constant for representation of a null value in user controls.
		/// </summary>
		public const string NONE = "<None>";

		/// <summary>
		/// Expression to determine the dataClass element containing a specific attribute value set 
		/// by dataClass'es name attribute.
		/// </summary>
		private const string REGISTRY_DATACLASS_QUERY = "//dataClass[@name='{DataClass}']";

		/// <summary>
		/// Component list.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private PropertyGridEx propertyGrid;
		private IPropertyEditor objWrapper;
    private CStateServiceProvider ssp;
    private CRegistryServiceProvider rsp;
    private EditorWindowsServiceProvider ewsp;
    private GraphicsServiceProvider gsp;
    private CDataAccessServiceProvider dasp;

		private Panel propertyGridPanel;
		private Label label;

		/// <summary>
		/// False until ActivateCurrentObjectChange runs, so selection changes are ignored while a
		/// document is being opened.
		/// </summary>
		private bool m_isReactingOnCurrentObjectChange;
		/// <summary>
		/// Holds the description area height while a window style layout loads, so it can be
		/// restored afterwards.
		/// </summary>
		private int m_PropertyGridDescriptionHeight;
		#endregion Members and constants

		#region Constructor
		/// <summary>
		/// Constructor initializes the tool window.
		/// </summary>
    public PropertyToolWindow(ToolWindowsServiceProvider twsp) : base(twsp)
		{
			InitializeComponent();

      twsp.LoadingWindowStyleLayout += new BoolStateChangeEventHandler(twsp_LoadingWindowStyleLayout);

      // State service
      ssp = (CStateServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(CStateServiceProvider)];
      // The same handlers must be unsubscribed in Dispose; the delegates are rebuilt there, so
      // removal depends on the state service matching them by target and method.
      ssp.SubscribeState(new StateChangeHandler(OnContextChanged), typeof(Application_CurrentObject));
      ssp.SubscribeState(new StateChangeHandler(editModeChanged), typeof(DataAccess_DocumentEditMode));
      ssp.SubscribeState(new StateChangeHandler(objectModified), typeof(DataAccess_ObjectModified));

      // Editor Window service
      ewsp = (EditorWindowsServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(EditorWindowsServiceProvider)];

      //Registry Service
      rsp = (CRegistryServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(CRegistryServiceProvider)];

			// Graphics service
			gsp = (GraphicsServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(GraphicsServiceProvider)];

      // Data Access Services
      dasp = CDataAccessServiceProvider.Instance;

			// Grid edits are passed on to the selected editor, which then raises PropertyChanged
			// back into PropertyValueChanged.
			propertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(propertyGrid_PropertyValueChanged);
		}

    private void twsp_LoadingWindowStyleLayout(object sender, BoolStateChangeEventArgs args)
    {
      if (args.Value)
      {
        // The description area is hidden while a layout loads and set back to the saved height
        // when loading ends.
        m_PropertyGridDescriptionHeight = propertyGrid.DescriptionAreaHeight;
        propertyGrid.DescriptionAreaHeight = -1;
      }
      else
      {
        propertyGrid.DescriptionAreaHeight = m_PropertyGridDescriptionHeight;
      }
    }

		private void propertyGrid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
		{
			IPropertyEditor p = propertyGrid.SelectedObject as IPropertyEditor;
			// Edits that leave the value unchanged are not reported, so the document is not marked
			// dirty for them.
			if(p != null && !object.Equals(e.OldValue, e.ChangedItem.Value) )
				p.OnPropertyChanged(e.ChangedItem.PropertyDescriptor, e.ChangedItem.Parent.PropertyDescriptor);
		}
		#endregion Constructor

		#region Release resources
		/// <summary>
		/// Releases used unmanaged and managed resource.
		/// </summary>
		/// <param name="disposing">True to release managed resources as well.</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(ssp != null)
				{
          ssp.UnsubscribeState(new StateChangeHandler(OnContextChanged), typeof(Application_CurrentObject));
          ssp.UnsubscribeState(new StateChangeHandler(editModeChanged), typeof(DataAccess_DocumentEditMode));
          ssp.UnsubscribeState(new StateChangeHandler(objectModified), typeof(DataAccess_ObjectModified));
				}

        // The grid handler is removed before the editor's handlers, so no edit event can arrive
        // halfway through teardown.
        propertyGrid.PropertyValueChanged -= new PropertyValueChangedEventHandler(propertyGrid_PropertyValueChanged);

				DisposeSelectedObjects(true);

				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion Release resources

		#region Methods

		/// <summary>
		/// Returns the instance of this window.
		/// </summary>
		public static PropertyToolWindow Instance
		{
      get { return ELDENIA.ADK.UI.Services.ToolWindowsServiceProvider.Instance[typeof(PropertyToolWindow)] as PropertyToolWindow; }
		}

    /// <summary>
    /// Set the document dirty using the DataAcess service port.
    /// </summary>
    protected void SetDocumentDirty()
    {
      dasp.DocumentPort.SetDocumentDirty();
    }

		/// <summary>
		/// Unsubscribes all IPropertyEditor events and dispose the object.
		/// </summary>
		/// <param name="nullReferences">Indicates whether object references should be nulled at the end.</param>
		protected void DisposeSelectedObjects(bool nullReferences)
		{
			// The selected object is assumed to be an IPropertyEditor, since DisplaySelectedObject
			// only ever assigns one.
			if(propertyGrid.SelectedObject != null)
			{
				((IPropertyEditor)propertyGrid.SelectedObject).NameChanged -= new EventHandler(NamePropertyChanged);
				((IPropertyEditor)propertyGrid.SelectedObject).RefreshContent -= new EventHandler(refreshPropertyGrid);
				((IPropertyEditor)propertyGrid.SelectedObject).PropertyChanged -= new PropertyChangedHandler(PropertyValueChanged);

				// With false the grid keeps showing the old object; DisplaySelectedObject then
				// replaces it right away.
				if(nullReferences)
					propertyGrid.SelectedObject = null;
			}

			if(nullReferences)
				objWrapper = null;
		}

		/// <summary>
		/// Set flag whether the current object may be displayed in the property propertyGrid tool window
		/// and enforce updating to current object.
		/// </summary>
		public void ActivateCurrentObjectChange()
		{
			m_isReactingOnCurrentObjectChange = true;

			// Shows the current selection at once instead of waiting for the next selection
			// change.
			StateBase s = CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject));
			if(s != null)
				OnContextChanged(s);
		}

		/// <summary>
		/// Set flag whether the current object may not be displayed in the property propertyGrid tool window.
		/// </summary>
		public void DeactivateCurrentObjectChange()
		{
			m_isReactingOnCurrentObjectChange = false;

			DisposeSelectedObjects(true);
		}


		/// <summary>
		/// Displays the customized objects of the specified provider object.
		/// </summary>
		/// <param name="selectedWrapper">Reference to a propertyprovider object.</param>
		protected void DisplaySelectedObject(IPropertyEditor selectedWrapper)
		{
			// Selecting the same editor again only refreshes it, so its handlers are never
			// subscribed twice.
			if(selectedWrapper != objWrapper)
			{
				DisposeSelectedObjects(false);

				objWrapper = selectedWrapper;

        // The caption is updated after objWrapper is set, so it shows the new object's display
        // name or just the base caption.
        SetToolWindowName();

				if(objWrapper != null)
				{
					objWrapper.NameChanged += new EventHandler(NamePropertyChanged);
					objWrapper.RefreshContent += new EventHandler(refreshPropertyGrid);
					objWrapper.PropertyChanged += new PropertyChangedHandler(PropertyValueChanged);
					// The "no properties" label and the grid fill the same panel; only one is
					// visible at a time.
					label.Visible = false;
					propertyGrid.SelectedObject = objWrapper;
				}
				else
				{
					propertyGrid.SelectedObject = null;
					label.Visible = true;
				}
			}
			else
			{
				RefreshContent();
			}
		}

    /// <summary>
    /// If one or more properties are changed, an event is send with the changed object, the
    /// modification type and the corresponding modified property
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="args">Data of the changed property.</param>
    private void PropertyValueChanged(object sender, PropertyChangedArgs args)
    {
      IPropertyEditor p = propertyGrid.SelectedObject as IPropertyEditor;
      if(p != null)
      {
        // The document is marked dirty before the modified state is published, so listeners see it
        // already dirty.
        SetDocumentDirty();

        DataAccess_ObjectModified st = new DataAccess_ObjectModified(p.DataObject, args.ModificationType);
				// A nested property is named "Parent.Property", for example "Size.Width" for Width
				// under Size.
				st.ChangedProperty = args.Parent == null ? args.PropertyName : string.Format("{1}.{0}", args.PropertyName, args.Parent.Name);
        // This window is excluded from receiving its own notice, so objectModified does not
        // refresh the grid mid-edit.
        st.IgnoreSender(this);
        ssp.SetState(st);
      }
    }

		/// <summary>
		/// Initializes the tool window specific components.
		/// </summary>
		private void InitializeComponent()
		{
			this.label = new System.Windows.Forms.Label();
			this.propertyGrid = new ELDENIA.ADK.UI.PropertyGridEx();
			this.propertyGridPanel = new System.Windows.Forms.Panel();
			this.propertyGridPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// label
			// 
			this.label.Dock = System.Windows.Forms.DockStyle.Fill;
			this.label.ForeColor = System.Drawing.Color.DimGray;
			this.label.Location = new System.Drawing.Point(0, 0);
			this.label.Name = "label";
			this.label.Size = new System.Drawing.Size(300, 300);
			this.label.TabIndex = 0;
			this.label.Text = "No properties associated with this object";
			this.label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// propertyGrid
			// 
			this.propertyGrid.AllowDrop = true;
			this.propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGrid.Location = new System.Drawing.Point(0, 0);
			this.propertyGrid.Name = "propertyGrid";
			this.propertyGrid.Size = new System.Drawing.Size(300, 300);
			this.propertyGrid.TabIndex = 0;
			// 
			// propertyGridPanel
			// 
			this.propertyGridPanel.Controls.Add(this.label);
			this.propertyGridPanel.Controls.Add(this.propertyGrid);
			this.propertyGridPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.propertyGridPanel.Location = new System.Drawing.Point(0, 0);
			this.propertyGridPanel.Name = "propertyGridPanel";
			this.propertyGridPanel.Size = new System.Drawing.Size(300, 300);
			this.propertyGridPanel.TabIndex = 2;
			// 
			// PropertyToolWindow
			// 
      this.Caption = KEY;
			this.Controls.Add(this.propertyGridPanel);
      this.DisplayName = KEY;
      this.Name = "PropertyToolWindow";
			this.Size = new System.Drawing.Size(300, 300);
			this.propertyGridPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion Methods

		#region Event implementation

    /// <summary>
    /// Receives a event of changed State value.
    /// </summary>
    protected void OnContextChanged(StateBase target)
    {
      // The service is also enabled during "loading mode" when opening a new document.
      if(m_isReactingOnCurrentObjectChange)
      {
        IPropertyEditor p = null;
				// While no document is loaded, p stays null and the grid is cleared.
				if(dasp.DocumentPort.IsLoaded)
				{
					Application_CurrentObject s = (Application_CurrentObject)target;
					try
					{
						if(!s.IsNone)
							p = s.Value.PropertyEditor;
					}
					catch(Exception ex)
					{
						// A failure to get the editor is reported and the grid is cleared instead
						// of the error being raised.
						CReports.ReportError (ex);
					}
				}
        DisplaySelectedObject(p);
      }
    }

    /// <summary>
    /// Receives a event of changed document edit mode State value.
    /// </summary>
    /// <param name="target">State object containing the new edit mode value.</param>
    protected void editModeChanged(StateBase target)
    {
			if (objWrapper != null)
			{
				DataAccess_DocumentEditMode s = (DataAccess_DocumentEditMode)target;
				// While the model is initializing the current object is not reloaded; any other
				// edit mode reloads it, since editability may change.
				if (s.Value != EditMode.InitializeModel)
				{
          OnContextChanged(CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject)));
				}
			}
    }

    /// <summary>
    /// Proceeds context help requested for the tool window content.
    /// </summary>
    protected override void OnHelpRequested(HelpEventArgs hevent)
    {
			if(propertyGrid.SelectedObject is IPropertyEditor)
			{
				string s = ((IPropertyEditor)propertyGrid.SelectedObject).HelpTopic;
				if(s != null)
				{
					CHelpServiceProvider.Instance.OpenContextHelp(s);
					hevent.Handled = true;
				}
			}

			// The base handler runs even when help was shown; Handled tells it the request was
			// already served.
			base.OnHelpRequested (hevent);
		}

    /// <summary>
    /// Sets the caption of the property tool window.
    /// </summary>
		protected void SetToolWindowName()
		{
      string caption = ResManager.GetString("PropertyTool.Caption");
      
      if(objWrapper != null)
        caption += " - " + objWrapper.DisplayName;

      Caption = caption;
		}

    /// <summary>
    /// Receives a event of a modified object.
    /// </summary>
    /// <param name="newState">State object containing the modified object.</param>
    protected void objectModified(StateBase newState)
    {
      DataAccess_ObjectModified s = (DataAccess_ObjectModified)newState;

      // Removals are skipped; the grid refreshes only when the shown object itself changes,
      // matched by ID.
      if (s.Type != ModificationType.RemoveData)
      {
        if (objWrapper != null && s.Value != null && objWrapper.DataObject != null)
        {
          // Refresh the window if an object is modified and it's the currently shown

          if (objWrapper.DataObject.ID == s.Value.ID)
          {
            RefreshContent();
          }
        }
      }
    }

		private void NamePropertyChanged(object sender, EventArgs e)
		{
			SetToolWindowName();
		}

    /// <summary>
    /// Refresh the content of the proeprty tool window from the current object.
    /// </summary>
    public void RefreshContent()
    {
      if (objWrapper != null)
      {
        objWrapper.OnRefreshContent();
      }

      SetToolWindowName();
    }

		private void refreshPropertyGrid(object sender, EventArgs e)
		{
			propertyGrid.Refresh();
		}
		#endregion Event implementation

    /// <summary>
    /// Applies the localized display name and caption.
    /// </summary>
    protected override void InitializeCulture()
    {
      DisplayName = ResManager.GetString("PropertyTool.DisplayName");
      SetToolWindowName();
    }

		#region DocumentOpened State class
		/// <summary>
		/// Priority 9999 places this rule after higher-priority rules, since 0 is the highest.
		/// </summary>
		[StateRule("DataAccess_DocumentOpened", 9999)]
		private class DocumentOpenedStateRule : StateRuleBase
		{
			/// <summary>
			/// Construct a rule instance.
			/// </summary>
			/// <param name="packageId">Package ID of the rule.</param>
			/// <param name="priority">Priority, 0 is the highest.</param>
			public DocumentOpenedStateRule(string packageId, int priority) : base (packageId, priority){}

			/// <summary>
			/// Preprocesses the DataAccess_DocumentOpened state. The current object change of the property
			/// tool window is deactivated while a loaded document is being opened.
			/// </summary>
			/// <param name="newState">State object for DataAccess_DocumentOpened.</param>
			/// <returns>RuleResult.Handled.</returns>
			public override RuleResult Apply(ref StateBase newState)
			{
				StateBoolean s = newState as StateBoolean;
				// A false value while a document is still loaded means a new document is being
				// opened, so selection tracking stops and the grid is cleared.
				if(s != null && !s.Value)
				{
					if(CDataAccessServiceProvider.Instance.DocumentPort.IsLoaded)
					{
						// If a document is being opened (Model is being initialized)
						// then deactivate the current object change for the property tool window.
						PropertyToolWindow.Instance.DeactivateCurrentObjectChange();
					}
				}
				return RuleResult.Handled;
			}
		}
		#endregion DocumentOpened State class

		#region DocumentOpened State Post class
		[StatePostRule("DataAccess_DocumentOpened", 9999)]
		private class DocumentOpenedStatePostRule : StateRuleBase
		{
			/// <summary>
			/// Construct a rule instance.
			/// </summary>
			/// <param name="packageId">Package ID of the rule.</param>
			/// <param name="priority">Priority, 0 is the highest.</param>
			public DocumentOpenedStatePostRule(string packageId, int priority) : base (packageId, priority){}

			/// <summary>
			/// Postprocesses the DataAccess_DocumentOpened state. The current object change of the property
			/// tool window is activated once the document has been opened.
			/// </summary>
			/// <param name="newState">State object for DataAccess_DocumentOpened.</param>
			/// <returns>RuleResult.Handled.</returns>
			public override RuleResult Apply(ref StateBase newState)
			{
				StateBoolean s = newState as StateBoolean;
				// Tracking resumes only after opening completes, and the current object is shown
				// again.
				if(s != null && s.Value)
				{
					PropertyToolWindow.Instance.ActivateCurrentObjectChange();
				}
				return RuleResult.Handled;
			}
		}
		#endregion DocumentOpened State Post class

    protected override IEnumerable<Control> ProvideActiveControlSet()
    {
      foreach (Control c in base.ProvideActiveControlSet()) yield return c;
      yield return propertyGrid;
    }

    protected override IEnumerable<ControlLayout> ProvidePersistentLayout()
    {
      yield return new PropertyGridLayout(propertyGrid);
    }
	}
}
