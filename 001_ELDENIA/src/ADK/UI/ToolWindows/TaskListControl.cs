#region Using Directives

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.ComponentModel;
using System.Resources;
using System.IO;
using System.Drawing;

using ComCtrlsNet;

using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;

using ELDENIA.DataStore.Engine;
#endregion // Using Directives

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Implements the Task List Control.
	/// </summary>
	[ToolWnd("TaskList", /* AllowLinking */ false, Shortcut.CtrlShiftL)]
	public class TaskListControl : ToolWindow, ILogControl
	{
		// XML node names used in current document when serializing TaskList entries
		private const string XML_NODE_TASK_LIST = "taskList";
		private const string XML_NODE_TASK_LIST_ITEM = "taskListItem";
		
		#region Member
		
		private ListViewControlEx listView1;
		private System.ComponentModel.IContainer components;
		private TaskTextBox textBox;
		private bool editingNewTask;
		private bool addTaskClicked;

        private CStateServiceProvider ssp;
		private CRegistryServiceProvider rsp;
		private CDataAccessServiceProvider dasp;
		private GraphicsServiceProvider gsp;

		private string user;
		private TaskComboBox comboBox;
		private bool m_ReadOnly;
		private ToolTip m_ToolTip;
		private LogManager m_LogManager;
		private bool suspendSaving;
		private bool ignoreLogManagerRemovalEvents;
		private int m_LoadedTaskListItemsCount;
		private MouseEventArgs mouseArgs;
		private string _lastTooltipText;
		#endregion // Member

        #region Internal members

        private class TaskItemType
        {
            public string AssemblyName;
            public string ClassName;
            public TaskItemType(string assemblyName, string className)
            {
                this.AssemblyName = assemblyName;
                this.ClassName = className;
            }
        }

        private struct ContextMenuItemInfo
        {
            public int RowIndex;
            public string Text;

            public ContextMenuItemInfo(int row, string text)
            {
                this.RowIndex = row;
                this.Text = text;
            }
        }
        #endregion // Internal members

		#region Statechange rules
		/// <summary>
		/// Runs for each change to the document-loaded state so the task list reloads from the new
		/// document.
		/// </summary>
		[StateRule("DataAccess_DocumentLoaded", 9999)]
		class DocumentLoadedStateRule : StateRuleBase
		{
			public DocumentLoadedStateRule(string packageId, int priority) : base (packageId, priority)
			{ }

			public override RuleResult Apply(ref StateBase newState)
			{
				DataAccess_DocumentLoaded state = newState as DataAccess_DocumentLoaded;
				if (state != null)
				{
					try
					{
						// Content is loaded only when the state reports a document loaded and the
						// port agrees.
						if (state.Value && CDataAccessServiceProvider.Instance.DocumentPort.IsLoaded)
						{
							// Initialize TaskList control, if loaded from document
                            ToolWindowsServiceProvider twsp = ToolWindowsServiceProvider.Instance;
                            string key = typeof(TaskListControl).Name;

                            if (twsp.ToolWindows.Contains(key))
                            {
                                TaskListControl tc = twsp.ToolWindows[key] as TaskListControl;
                                if (tc != null)
                                {
									tc.InitializeTaskListContent();
								}
							}
						}
					}
					catch (Exception ex)
					{
						CReports.ReportError(ex);
					}
				}
				// Always continues, so a failure here never stops other rules for the state
				// change.
				return RuleResult.Continue;
			}
		} // End class DocumentLoadedStateRule
		#endregion // Statechange Rules

		/// <summary>
		/// Get Instance of TaskListControl.
		/// </summary>
		public static TaskListControl Instance 
		{
			get 
			{
                return ToolWindowsServiceProvider.Instance[typeof(TaskListControl)] as TaskListControl;
			}
		} // End Instance
		private string formerText = "";
		private int editedRowIndex = -1;
		private bool displayReadOnlyWarningMessageOnce = true;
		/// <summary>
		/// Standard Constructor
		/// </summary>
		public TaskListControl(ToolWindowsServiceProvider twsp) : base(twsp)
		{
			m_LogManager = new LogManager();

			// Set the NavigationService
			m_LogManager.NavigationService = NavigationServiceProvider.Instance;

			// Handle the Logmanager Events
			m_LogManager.ItemAdded += new ItemAddedHandler(m_LogManager_ItemAdded);
			m_LogManager.BeforeItemRemoved += new ItemInfoHandler(m_LogManager_BeforeItemRemoved);
			m_LogManager.Cleared += new System.EventHandler(m_LogManager_Cleared);

			// The LogManager handlers are wired before Init builds the list view, so items added
			// before then would reach a null list.
			Init();
		}

		/// <summary>
		/// ITaskListControl Member
		/// </summary>
		public bool ReadOnly // read only if not in edit mode
		{
			get 
			{
				return m_ReadOnly;
			}
		} // End ReadOnly

		#region Constructor Helper methods

		/// <summary>
		/// Constructor
		/// </summary>
		private void Init()
		{
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.UserPaint, true);

			InitializeComponent();

			listView1.CustomDraw = true;

            // Handle the ScrollWheel event of the ListView
            listView1.ScrollBarUsedEvent += new ScrollBarUsedEventHandler(loseFocus);

			user = Environment.UserName;
			ssp = (CStateServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(CStateServiceProvider)];
			rsp = (CRegistryServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(CRegistryServiceProvider)];
			dasp = (CDataAccessServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(CDataAccessServiceProvider)];
			gsp = (GraphicsServiceProvider)m_serviceprovider.ServiceManager.Services[typeof(GraphicsServiceProvider)];
			listView1.GraphicsSP = gsp;

			m_ToolTip = new System.Windows.Forms.ToolTip();
			m_ToolTip.ShowAlways = true;
		} // End Init

		/// <summary>
		/// Clean up when disposing
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
                // Pairs with the subscription at the end of InitializeComponent.
                this.Resize -= new EventHandler(TaskListControl_Resize);

				if (components != null)
				{
					components.Dispose();
				} // End if
			} // End if
			base.Dispose(disposing);
		} // End Dispose

		/// <summary>
		/// Required method for designer support.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(TaskListControl));
			this.listView1 = new ListViewControlEx();
			this.textBox = new TaskTextBox();
			this.comboBox = new TaskComboBox(this);
			this.SuspendLayout();
			// 
			// listView1
			// 
			this.listView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.listView1.CustomDraw = true;
			this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listView1.FirstLineFocusChecked = false;
			this.listView1.FirstLinePriority = ELDENIA.ADK.UI.Logging.TaskListItemPriority.Normal;
			this.listView1.FullRowSelect = true;
			this.listView1.GridLines = true;
			this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.listView1.CheckBoxes = true;
			this.listView1.Name = "listView1";
			this.listView1.OwnerDraw = false;
			this.listView1.Size = new System.Drawing.Size(736, 273);
			this.listView1.TabIndex = 0;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listViewKeyDown);
			this.listView1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mouseDown);
			this.listView1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.mouseUp);
            this.listView1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.mouseMove);
			this.listView1.Click += new System.EventHandler(this.clicked);
			this.listView1.DoubleClick += new System.EventHandler(this.doubleClicked);
			// 
			// textBox
			// 
			this.textBox.BackColor = System.Drawing.SystemColors.Window;
			this.textBox.Enabled = false;
			this.textBox.Location = new System.Drawing.Point(328, 64);
			this.textBox.Name = "textBox";
			this.textBox.Size = new System.Drawing.Size(344, 16);
			this.textBox.TabIndex = 0;
			this.textBox.Visible = false;
			this.textBox.LostFocus += new System.EventHandler(this.textBoxLostFocus);
			this.textBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxKeyDown);
			// 
			// comboBox
			// 
			this.comboBox.Enabled = false;
			this.comboBox.Visible = false;
			this.comboBox.TabIndex = 0;
			this.comboBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.comboBoxKeyDown);
			this.comboBox.Leave += new System.EventHandler(this.comboBoxLeave);
			//
			// TaskListControl
			//
			this.Caption = "Task List";
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.comboBox,this.textBox, this.listView1});
			this.DisplayName = "Task &List";
			this.Name = "TaskListControl";
			this.Size = new System.Drawing.Size(736, 273);
			
			this.ResumeLayout(false);
			
			this.Resize += new EventHandler(TaskListControl_Resize);
		} // End InitializeComponent
		#endregion // Constructor Helper methods

		//-----------------------------------------------------------------------------
		// Method:		ProvideActiveControlSet
		// Class:		TaskListControl
		// Description:	
		//-----------------------------------------------------------------------------

		/// <summary>
		/// Gets the active control location for the Move command (to initial focus on the control).
		/// <para>Enumerates a set of controls that are eligable to hold the active input</para>
		/// </summary>
		/// <remarks>
		/// NOTE: Override this property to customize the active control rotation order.
		/// </remarks>
		/// <returns>Any set of containers or controls in display order.</returns>
		protected override IEnumerable<Control> ProvideActiveControlSet()
		{
			yield return listView1;
			// The inner box of the task text box is listed, as it is the control that holds input.
			yield return textBox.textBox;
			yield return comboBox;
			// NOTE: After the last control, the locator will move up the active control graph,
			// and ask the containter for its position in that context.
		} // End ProvideActiveControlSet

		//-----------------------------------------------------------------------------
		// Method:		ShowContextMenu
		// Class:		TaskListControl
		// Description:	show the popup context menu
		//----------------------------------------------------------------------------- 
		private void ShowContextMenu(int X, int Y)
		{
            ListViewItem item = listView1.GetItemAt(X, Y);
            if (item != null)
            {
                try
                {
                    ContextMenuStrip popUp = new ContextMenuStrip();
                    int pictureIndex;

                    TaskListItemBase logItem = null;
                    bool isPromptListItem = false;

                    ContextMenuItemInfo menuItemInfo;

                    bool isChangeDescriptionAllowed = true;
                    // Row 0 is the prompt row only while it is shown and the list is writable; it
                    // has no task behind it.
                    if ((item.Index == 0) && !ReadOnly && listView1.DisplayFirstRow)
                    {
                        isPromptListItem = true;
                        menuItemInfo = new ContextMenuItemInfo(0, null);
					}
					else
					{
                        logItem = (TaskListItemBase)this.listView1.Items[item.Index].Tag;
                        isChangeDescriptionAllowed = logItem.CanChangeDescription;

                        menuItemInfo = new ContextMenuItemInfo(item.Index, logItem.Description);
					}

                    // copy a task list entry
                    pictureIndex = gsp.GetPictureIndex("Copy");
                    ToolStripItem copyItem = popUp.Items.Add("Copy", gsp.ImageList.Images[pictureIndex], new EventHandler(ContextMenu_Copy));
                    ((ToolStripMenuItem)copyItem).ShortcutKeys = Keys.C | Keys.Control;
                    
                    // delete a task list entry
                    pictureIndex = gsp.GetPictureIndex("Delete");
                    ToolStripItem deleteItem = popUp.Items.Add("Delete", gsp.ImageList.Images[pictureIndex], new EventHandler(ContextMenu_Delete));
                    // Read-only: persistent tasks cannot be deleted, as the change could not be
                    // saved.
                    deleteItem.Enabled = (!isPromptListItem && !(ReadOnly && logItem.IsPersistent));
                    ((ToolStripMenuItem)deleteItem).ShortcutKeys = Keys.Delete;

                    popUp.Items.Add("-");

                    // navigate from a task list entry to the application issue that caused the creation of the task list entry
                    ToolStripItem navigateItem = popUp.Items.Add("Navigate", null, new EventHandler(ContextMenu_Navigate));
                    navigateItem.Enabled = (!isPromptListItem && logItem.NavigationInfo != null);
                    // The row index is kept in the menu item so the handler finds the task the
                    // menu was opened on.
                    navigateItem.Tag = menuItemInfo;

                    popUp.Show(this.listView1.PointToScreen(new Point(X, Y)));
				}
                catch (Exception ex)
                {
                    CReports.ReportError(ex);
                }
			}
		} // End ShowContextMenu
		
		//-----------------------------------------------------------------------------
		// Method:		ContextMenu_ (various)
		// Class:		TaskListControl
		// Description:	handle click on popup menu items
		//----------------------------------------------------------------------------- 
		private void ContextMenu_Copy(object sender, EventArgs e)
		{
			MenuServiceProvider.Instance.OnCopyItem(this, EventArgs.Empty);
		} // End ContextMenu_Copy

		private void ContextMenu_Delete(object sender, EventArgs e)
		{
			RemoveSelectedTaskItems();
		} // End ContextMenu_Delete

		private void ContextMenu_Navigate(object sender, EventArgs e)
		{
            ToolStripItem item = sender as ToolStripItem;
            if (item != null)
            {
                if (item.Tag is ContextMenuItemInfo)
                {
                    ContextMenuItemInfo menuItemInfo = (ContextMenuItemInfo)item.Tag;

                    // Uses the row index taken when the menu opened; rows changed since then shift
                    // what this finds.
                    TaskListItemBase logItem = (TaskListItemBase)listView1.Items[menuItemInfo.RowIndex].Tag;
                    if (logItem.NavigationInfo != null)
                    {
                        LogManager.NavigateItem(logItem);
                    }
                }
                else
                {
                    CReports.ReportInfo(    "Context menu item handler is missing 'ContextMenuItemInfo' data",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		} // End ContextMenu_Navigate

        //-----------------------------------------------------------------------------
        // Method:		ContextMenu_Edit
        // Class:		TaskListControl
        // Description:	handle click on popup menu items
        //----------------------------------------------------------------------------- 
        private void ContextMenu_Edit(object sender, EventArgs e)
        {
            MenuItemEx menuItem = sender as MenuItemEx;
            if (menuItem != null)
            {
                if (menuItem.Tag is ContextMenuItemInfo)
                {
                    ContextMenuItemInfo menuItemInfo = (ContextMenuItemInfo)menuItem.Tag;

                    // Row 0 here is taken to be the prompt row.
                    if (menuItemInfo.RowIndex == 0)
                    {
                        editFirstLineTextBox();
					}
					else
					{
                        ShowDescriptionBox(menuItemInfo.RowIndex, menuItemInfo.Text);
					}
				}
                else
                {
                    CReports.ReportInfo("Context menu item handler is missing 'ContextMenuItemInfo' data",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		} // End ContextMenu_Edit

        /// <summary>
        /// Listview Keydown event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void listViewKeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Return:
                    if (listView1.SelectedIndices.Count == 1)
                    {
                        if (listView1.SelectedIndices[0] == 0)
                        {
                            if (editingNewTask == true)
                            {
                                AddChangeTask();
                                EndEditNewTask();
                            }
                        }
                        else
                        {
                            TaskListItemBase tli = (TaskListItemBase)listView1.Items[listView1.SelectedIndices[0]].Tag;
                            if (tli.NavigationInfo != null)
                            {
                                LogManager.NavigateItem(tli);
                            }
                        }
                    }
                    break;
                case Keys.Escape:
                    if (listView1.SelectedIndices.Count == 1 && listView1.SelectedIndices[0] == 0)
                    {
                        if (editingNewTask == true)
                        {
                            EndEditNewTask();
                        }
                    }
                    break;
                case Keys.Delete:
                    RemoveSelectedTaskItems();
                    break;
                case Keys.F2:
                    if (listView1.SelectedIndices.Count == 1)
                    {
                        if (listView1.SelectedIndices[0] == 0 && !ReadOnly && listView1.DisplayFirstRow)
                        {
                            editFirstLineTextBox();
						}
						else
						{
                            TaskListItemBase item = listView1.SelectedItems[0].Tag as TaskListItemBase;
                            // Read-only blocks editing persistent tasks; only tasks allowing
                            // description changes open the box.
                            if ((item != null) && item.CanChangeDescription && !(ReadOnly && item.IsPersistent))
                            {
                                ShowDescriptionBox(listView1.SelectedItems[0].Index, item.Description);
                            }
						}
					}
                    break;
                case Keys.Insert:
                    if (!ReadOnly)
                    {
                        this.listView1.SelectedItems.Clear();
                        // Insert selects the prompt row to start a new task; this assumes row 0
                        // exists, which holds while it is shown.
                        this.listView1.Items[0].Selected = true;
                        editFirstLineTextBox();
					}
					break;
			} // End switch
		} // End listViewKeyDown

		/// <summary>
		/// TaskListControl ScrollBarUsedEvent Delegate.
		/// </summary>
		private void loseFocus()
		{
            // Just focus the listview (textbox.blur invokes textbox save)
            if (textBox.Focused) { listView1.Focus(); }
            else if (comboBox.Focused) { listView1.Focus(); }
		} // End loseFocus

		/// <summary>
		/// Add or change a TaskListItem
		/// </summary>
		private void AddChangeTask()
		{
			if (this.listView1.SelectedIndices.Count == 1)
			{
                // A new task is taken from the text box only with the prompt row being edited; an
                // empty text adds nothing.
                if (editingNewTask == true || addTaskClicked == true)
                {
                    if (textBox.Text.Length > 0)
                    {
                        // With the prompt row's focus box checked, the new task links to the
                        // current application object so it can be navigated to later; without a
                        // current object it gets no link.
                        if (listView1.FirstLineFocusChecked)
                        {
                            // Find a valid ID for the navigation
                            NavigationInfo ni = null;
                            Application_CurrentObject caState = ssp.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
                            if (caState != null && caState.Value != null)
                            {
                                ni = new NavigationInfo(caState.Value.ID, NavigationFailureRule.Error);
                            }
                            UserTaskListItem taskItem = new UserTaskListItem(textBox.Text, listView1.FirstLinePriority, false, ni);
                            LogManager.AddItem(taskItem);
                            // Reset first line controls
                            listView1.FirstLineFocusChecked = false;
                            listView1.FirstLinePriority = TaskListItemPriority.Normal;
                        }
                        else
                        {
                            UserTaskListItem taskItem = new UserTaskListItem(textBox.Text, listView1.FirstLinePriority, false);
                            LogManager.AddItem(taskItem);
                            // Reset first line controls
                            listView1.FirstLinePriority = TaskListItemPriority.Normal;
                        }
                    }
                }
                else if(editedRowIndex > 0 || (editedRowIndex == 0 && !listView1.DisplayFirstRow))
                {
                    ((TaskListItemBase)listView1.Items[editedRowIndex].Tag).Description = textBox.Text;

                    // Save the changes                    
                    saveTaskList();
                }
			} // End if
		} // End AddChangeTask

		/// <summary>
		/// Begin editing a new task: The first line of the TaskList will be changed into an editing-mode.
		/// Place the content of the TaskBox into the first row and let it edit in this area.
		/// </summary>
		/// <param name="text">Content of the TaskBox</param>
		private void startEditNewTask(string text)
		{
			// Column 3 is the description column, the same one the text box is placed over.
			listView1.FirstRow.SubItems[3].Text = text;
			editingNewTask = true;
		} // End startEditNewTask

		/// <summary>
		/// End editing the new task
		/// </summary>
		private void EndEditNewTask()
		{
			listView1.FirstRow.SubItems[3].Text = formerText;
			editingNewTask = false;
			addTaskClicked = false;
		} // End EndEditNewTask

		/// <summary>
		/// ComboBox Keydown Event Handler
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void comboBoxKeyDown(object sender, KeyEventArgs e)
		{
            if (e.KeyCode == Keys.Return)
            {
                // revert changes and leave edit mode
                listView1.Focus();
            }
            else if (e.KeyCode == Keys.Escape)
            {
                if (listView1.SelectedItems.Count == 1)
                {
                    if (listView1.SelectedIndices[0] == 0 && !ReadOnly)
                    {
                        // Escape puts back the stored priority before focus moves, so the Leave
                        // handler commits the old value.
                        comboBox.Priority = listView1.FirstLinePriority;
                    }
                    else
                    {
                        TaskListItemBase tli = (TaskListItemBase)listView1.SelectedItems[0].Tag;
                        comboBox.Priority = tli.Priority;
                    }
                }
                listView1.Focus();
			} // End if
		} // End comboBoxKeyDown

		/// <summary>
		/// ComboBox LostFocus Event Handler
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void comboBoxLeave(object sender, EventArgs e)
		{
            if (comboBox.Visible)
            {
                comboBox.Enabled = false;
                comboBox.Visible = false;
                if (listView1.SelectedIndices.Count == 1)
                {
                    int Index = listView1.SelectedIndices[0];
                    if (Index == 0 && !ReadOnly)
                    {
                        listView1.FirstLinePriority = comboBox.Priority;
                    }
                    else
                    {
                        TaskListItemBase tli = (TaskListItemBase)listView1.Items[Index].Tag;
                        tli.Priority = comboBox.Priority;
                        saveTaskList();
                    }
				} // End if
                listView1.Focus();
			} // End if
		} // End comboBoxLeave

		/// <summary>
		/// TaskBox KeyDown Event Handler
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void textBoxKeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Escape:
					// Revert to original text and end editing.
                    if (listView1.SelectedItems.Count == 1)
                    {
                        if (listView1.SelectedIndices[0] == 0 && !ReadOnly)
                        {
                            // Escape on the prompt row clears the text, so the LostFocus that
                            // follows adds no task.
                            textBox.Text = "";
                        }
                        else
                        {
                            TaskListItemBase tli = (TaskListItemBase)listView1.SelectedItems[0].Tag;
                            // Restoring the old description makes the save on LostFocus leave the
                            // task unchanged.
                            textBox.Text = tli.Description;
                        }
                    }
					listView1.Focus();
					break;
				case Keys.Return:
					// Same as tabbing elsewhere, saves the TaskBox
					listView1.Focus();
					break;
				case Keys.Right:
					// do nothing
					break;
				case Keys.Down:
					// End editing the TaskBox and focus on the next row
					listView1.Focus();
					// Lets the focus change and its LostFocus save finish before the selection
					// moves.
					Application.DoEvents();
					if (listView1.SelectedItems.Count == 1)
					{
						// Stops at the last row; Up below stops at row 0.
						if (listView1.SelectedItems[0].Index < (listView1.Items.Count - 1))
						{
							int selectedIndex = listView1.SelectedItems[0].Index;
							listView1.Items[selectedIndex + 1].Selected = true;
							listView1.Items[selectedIndex + 1].Focused = true;
							listView1.Items[selectedIndex].Selected = false;
						}
					}
					break;
				case Keys.Up:
					// End editing the TaskBox and focus on the previous row
					listView1.Focus();
					Application.DoEvents();
					if (listView1.SelectedItems.Count == 1)
					{
						if (listView1.SelectedItems[0].Index > 0)
						{
							int selectedIndex = listView1.SelectedItems[0].Index;
							listView1.Items[selectedIndex - 1].Selected = true;
							listView1.Items[selectedIndex - 1].Focused = true;
							listView1.Items[selectedIndex].Selected = false;
						}
					}
					break;
				case Keys.F2:
					// End editing the TaskBox
					listView1.Focus();
					break;
			} // End switch
		} // End textBoxKeyDown

		/// <summary>
		/// TaskListControl LostFocus Event Handler.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void textBoxLostFocus(object sender, System.EventArgs e)
		{
			// Leaving the text box after clicking into the prompt row adds the task at once, so a
			// click elsewhere does not lose the typed text.
			if (addTaskClicked && textBox.Text.Length > 0)
			{
				// Transfer text into the first line and continue to save instantly	
				startEditNewTask(textBox.Text);
				AddChangeTask();
				EndEditNewTask();
			}
			else
			{
				// Save task list item
				AddChangeTask();
				if (editingNewTask == true || addTaskClicked == true)
				{ // Cancel editing the text
					EndEditNewTask();
				}

			}
			// Runs on every focus loss, so editedRowIndex goes back to -1 after each edit.
			HideDescriptionBox();
		} // End textBoxLostFocus

		/// <summary>
		/// Show TextBox for editing the first (prompt) line.
		/// </summary>
		private void editFirstLineTextBox()
		{
			// Show the TaskBox to edit the first item
			String taskDescription = editingNewTask ? listView1.Items[0].SubItems[3].Text : "";
			ShowDescriptionBox(0, taskDescription);
			addTaskClicked = true;
		} // End editFirstLineTextBox
		#region ILogControl Implementation
		#region Private methods

		/// <summary>
		/// Restores the task list items from document and initializes the task list control;
		/// Called when a document has been loaded.
		/// </summary>
		internal void InitializeTaskListContent()
		{
			try
			{
				// Starts read-only so that clearing and loading cannot save into the document;
				// only a writable edit mode clears this below.
				m_ReadOnly = true;
				// Clearing raises Cleared, whose save is skipped here because ReadOnly is still
				// true.
				ClearLog();
				if (dasp.DocumentPort.IsLoaded)
				{
					// document is loaded
					displayReadOnlyWarningMessageOnce = true;

					// Read-only document
					DataAccess_DocumentEditMode DEM = ssp.GetState(typeof(DataAccess_DocumentEditMode)) as DataAccess_DocumentEditMode;
					// Writable only with an edit mode set and the document category neither
					// Archive nor Other.
					if (DEM != null && DEM.Value != EditMode.None && (dasp.DocumentPort.DocumentCategory != DocumentExtensionCategory.Archive)
						&& (dasp.DocumentPort.DocumentCategory != DocumentExtensionCategory.Other))
					{
						m_ReadOnly = false;
					}

					this.listView1.DisplayFirstRow = !this.ReadOnly;
					if (ReadOnly == false && this.listView1.DisplayFirstRow)
					{
						// Keeps the prompt row's description text so EndEditNewTask can put it
						// back after each edit.
						formerText = this.listView1.FirstRow.SubItems[3].Text;
					}

					// Check whether the database has a tasklist
					string taskListItems = dasp.DocumentPort.DocumentRoot.Data.TaskListItems;
					if (taskListItems != null && taskListItems != string.Empty)
					{
						StringReader stringReader = new StringReader(taskListItems);
						XmlTextReader textReader = new XmlTextReader(stringReader);
						// No resolver, so the stored XML cannot make the reader fetch external
						// entities.
						textReader.XmlResolver = null;
						bool valid = false;

						try
						{
							// The stored text must start with the taskList element; anything else
							// is reported and nothing is loaded.
							textReader.ReadStartElement(XML_NODE_TASK_LIST);
							valid = true;
						}
						catch (XmlException)
						{
							CReports.ReportInfo("TaskList data cannot be read from this document due to unrecognized data format." + Environment.NewLine
							+ textReader.ReadOuterXml(), MessageBoxButtons.OK, MessageBoxIcon.Error);
						}

						if (valid)
						{
                            suspendSaving = true;
                            try
                            {
                                TaskListItemBase[] items = TaskListItemBase.CreateFromXml(textReader);
                                if (items != null && items.Length > 0)
                                {
                                    LogManager.AddItemRange(items);
                                }
                            }
                            finally
                            {
                                // Reset even if CreateFromXml or AddItemRange throws, so later
                                // additions are still saved.
                                suspendSaving = false;
                            }
						}
						textReader.Close();
					}
					// Remember how many items have been loaded
					m_LoadedTaskListItemsCount = LogManager.Items.Count;
				}
				else
				{
					this.listView1.DisplayFirstRow = false;
				} // End if
			}
			catch (Exception exc)
			{
				CReports.ReportError(exc);
			}
		} // InitializeTaskListContent

		/// <summary>
		/// Creates a listview item from the information contained in a task list item
		/// and adds it to the listview.
		/// </summary>
        /// <param name="taskItem">task list item information</param>
        private void AddItemToListView(TaskListItemBase taskItem)
		{
			ListViewItem taskViewItem = new ListViewItem();
            taskViewItem.Tag = taskItem;
			listView1.Items.Add(taskViewItem);
		} // AddItemToListView


		/// <summary>
		/// Removes all items (but the first if prompt is enabled) from listview.
		/// </summary>
		private void RemoveAllListViewItems()
		{
			// With the prompt row shown, it stays and is selected; otherwise all rows go.
			if (listView1.DisplayFirstRow)
			{
				// remove all items but the first
				for (int row = listView1.Items.Count - 1; row > 0; row--)
				{
					listView1.Items.RemoveAt(row);
				}
				// select the first (prompt) item
				listView1.Items[0].Selected = true;
			}
			else
			{
				listView1.Items.Clear();
			}
		} //End RemoveAllListViewItems

        /// <summary>
        /// Removes a listview item from the listview control.
        /// </summary>
        /// <param name="taskItem">taskitem identifying listview item to remove</param>
        /// <param name="isDirty">flag indicating if the deletion of a persistent task list item will make the document possibly dirty</param>
        private void RemoveListViewItem(TaskListItemBase taskItem, out bool isDirty)
        {
            isDirty = false;
            if (taskItem != null)
            {
                TaskListItemBase item;
                for (int row = 0; row < listView1.Items.Count; row++)
                {
                    item = listView1.Items[row].Tag as TaskListItemBase;
                    if (item != null)
                    {
                        if (item == taskItem)
                        {
                            listView1.Items.RemoveAt(row);
                            if (taskItem.IsPersistent)
                            {
                                isDirty = true;
                            }
                            break;
                        }
                    }
                }
            }
        } // RemoveListViewItem

		/// <summary>
		/// Removes the selected tasks from the list view and removes
		/// their log items from the log manager.
		/// </summary>
		private void RemoveSelectedTaskItems()
		{
			int lastRowIndex = 0;
			// With the prompt row shown, row 0 has no task item and is never deleted.
			int firstRowIndex = listView1.DisplayFirstRow ? 1 : 0;

			// RemoveItem raises BeforeItemRemoved, whose handler would remove the row again and
			// save each time; this flag makes it a no-op while rows are removed here.
			ignoreLogManagerRemovalEvents = true;

			for (int row = firstRowIndex; row < listView1.Items.Count; row++)
			{
				if (listView1.Items[row].Selected)
				{
					TaskListItemBase taskItem = listView1.Items[row].Tag as TaskListItemBase;
                    if (taskItem != null)
					{
						// Persistent items stay while read-only, since their removal could not be
						// saved.
						if (!taskItem.IsPersistent || !ReadOnly)
						{
							listView1.Items.RemoveAt(row);
							LogManager.RemoveItem(taskItem);
							// After removal this index points at the row that followed, so it is
							// selected next; if it was the last row, the new last row is selected.
							lastRowIndex = row;
							// RemoveAt shifts the later rows up one, so the same index is checked
							// again; without this every second selected row would be skipped.
							row--;
						}
					}
				}
			}
			ignoreLogManagerRemovalEvents = false;

			// If all rows are selected, connect focus to first row
			if (listView1.SelectedItems.Count == 0)
			{
				// select the next item or the last one
				if (lastRowIndex < listView1.Items.Count)
				{
					listView1.Items[lastRowIndex].Selected = true;
				}
				else if (listView1.Items.Count > 0)
				{
					listView1.Items[listView1.Items.Count - 1].Selected = true;
				}
			}

			// Save data
			saveTaskList();
		} // End RemoveSelectedTaskItems

        /// <summary>
        /// Save non prompt TaskItems to XML string and write it to DataBase.
        /// </summary>
        private void saveTaskList()
        {
            if (!ReadOnly)
            {
                StringWriter stringWriter = new StringWriter();
                XmlTextWriter textWriter = new XmlTextWriter(stringWriter);
                textWriter.WriteStartElement(XML_NODE_TASK_LIST);

                int storedItemCount = 0;
                for (int row = 0; row < LogManager.Items.Count; ++row)
                {
                    // Items that are not TaskListItemBase would give null here; ItemAdded only
                    // reports them and does not add rows.
                    TaskListItemBase item = LogManager.Items[row] as TaskListItemBase;
                    // Only persistent items go into the document; the rest live only in the list
                    // for this session.
                    if (item != null && item.IsPersistent)
                    {
                        item.WriteToXml(textWriter);
                        storedItemCount++;
                    }
                } // End for
                textWriter.WriteEndElement();

                string output = stringWriter.ToString();
                textWriter.Close();

                // Check how many items are stored in the document and try to avoid setting the dirty flag due
                // to unsignificant changes for that case where there are no items in the database but TaskList is
                // was opened and the document was closed without changing the content of the TaskList
                if ((m_LoadedTaskListItemsCount != storedItemCount) ||
                    (m_LoadedTaskListItemsCount > 0 && String.Compare(dasp.DocumentPort.DocumentRoot.Data.TaskListItems, output, false) != 0))
                {
                    dasp.DocumentPort.DocumentRoot.Data.TaskListItems = output;
                    m_LoadedTaskListItemsCount = storedItemCount;
                    
                    if (ssp != null)
                    {
                        // The document is marked dirty only when the stored XML was actually
                        // replaced.
                        ssp.SetState(new DataAccess_Dirty(true));
                    }
                }
            }
        } // End saveTaskList

		/// <summary>
		/// Show the Description box for a row with the given text
		/// </summary>
		/// <param name="row">ComCtrlsNet.ListView row-index</param>
		/// <param name="text">The text which should be shown in the description box</param>
		private void ShowDescriptionBox(int row, string text)
		{
			editedRowIndex = row;
			// Show the item for title 'Description'
			textBox.Text = text;
			// The box is placed over the description cell and moved by the border width: 2 pixels
			// for Fixed3D, 1 for FixedSingle.
			Rectangle rect = listView1.GetSubItemRectangle(row, 3);
			textBox.Size = new Size(rect.Width - 1, rect.Height - 1);
			textBox.Location = new Point(rect.X + 1, rect.Y);
			if (listView1.BorderStyle == BorderStyle.Fixed3D)
			{
				textBox.Location = new Point(textBox.Location.X + 2, textBox.Location.Y + 2);
			}
			else if (listView1.BorderStyle == BorderStyle.FixedSingle)
			{
				textBox.Location = new Point(textBox.Location.X + 1, textBox.Location.Y + 1);
			} // End if
			textBox.Visible = true;
			textBox.Enabled = true;
			textBox.Focus();
			// While in-place editing is on, mouseUp and mouseMove do not show menus or tooltips.
			listView1.StartInLineEditing(textBox);
		} // End ShowDescriptionBox

		/// <summary>
		/// Hides the description box
		/// </summary>
		private void HideDescriptionBox()
		{
			editedRowIndex = -1;
			textBox.Enabled = false;
			textBox.Visible = false;
			listView1.StopInLineEditing();
		} // End HideDescriptionBox

		/// <summary>
		/// Tasklist control resize callback method.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void TaskListControl_Resize(object sender, EventArgs e)
		{
			listView1.ResizeDescriptionColumn();
		} // End TaskListControl_Resize

		#endregion // Private methods

		/// <summary>
		/// Clear the content of log manager (and TaskList).
		/// </summary>
		public void ClearLog()
		{
			if (m_LogManager != null)
			{
				m_LogManager.Clear();
			}
		} // End ClearLog

		/// <summary>
		/// Get instance of LogManager 
		/// </summary>
		public ILogManager LogManager
		{
			get { return m_LogManager; }
		} // End LogManager
		#region LogManager_EventHandlers

		/// <summary>
		/// Event handler for the 'ItemAdded' event raised by the log manager.
		/// </summary>
		/// <param name="sender">Sender object</param>
		/// <param name="args">Event arguments</param>
		private void m_LogManager_ItemAdded(object sender, ItemAddedArgs args)
		{
			TaskListItemBase logItem;

			bool promptHiddenItemsAdded = false;
			for (int row = 0; row < args.Items.Length; row++)
			{
				logItem = args.Items[row] as TaskListItemBase;
				if (logItem != null)
				{
					try
					{
						// Persistent items added while read-only are shown but never saved; the
						// user is warned once per loaded document.
						if ((ReadOnly) && (logItem.IsPersistent))
						{
							promptHiddenItemsAdded = true;
						}
						AddItemToListView(logItem);
					}
					catch (Exception exc)
					{
						CReports.ReportError(exc);
					}
				}
				else
				{
					CReports.ReportInfo(String.Format("Item '{0}' cannot be added to the TaskList because of invalid data type '{1}'", args.Items[row].ToString(),
						args.Items[row].GetType().FullName), MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}

			// While loading, neither the warning nor the save runs.
			if (!suspendSaving)
			{
				if (displayReadOnlyWarningMessageOnce)
				{
					if (promptHiddenItemsAdded)
					{
						CReports.ReportInfo("WARNING: Permanent Task List item(s) will not be saved this time because currently opened document is read-only!",
							MessageBoxButtons.OK, MessageBoxIcon.Warning);
						displayReadOnlyWarningMessageOnce = false;
					}
				}
				// Save the changes for any case durable/non-durable tasks are added to the tasklist
				saveTaskList();
			}
		} // End m_LogManager_ItemAdded

		/// <summary>
		/// Event handler for the 'BeforeItemRemoved' event raised by the log manager.
		/// </summary>
		/// <param name="sender">Sender object</param>
		/// <param name="args">Event arguments</param>
		private void m_LogManager_BeforeItemRemoved(object sender, ItemInfoArgs args)
		{
			if (!ignoreLogManagerRemovalEvents)
			{
				bool isDirty;
				// Removals started elsewhere save only when a persistent item went, since others
				// are never stored.
				RemoveListViewItem(args.Item as TaskListItemBase, out isDirty);
				if (isDirty)
				{
					// Save the changes
					saveTaskList();
				}
			}
		} // End m_LogManager_BeforeItemRemoved

		/// <summary>
		/// Event handler for the 'Cleared' event raised by the log manager.
		/// </summary>
		/// <param name="sender">Sender object</param>
		/// <param name="e">Event arguments</param>
		private void m_LogManager_Cleared(object sender, EventArgs e)
		{
			// ClearLog during loading still saves here, but ReadOnly is true then so nothing is
			// written.
			if (!ignoreLogManagerRemovalEvents)
			{
				try
				{
					RemoveAllListViewItems();

					saveTaskList();
				}
				catch (Exception exc)
				{
					CReports.ReportError(exc);
				}
			}
		} // End m_LogManager_Cleared

		#endregion // LogManager_EventHandlers

		#endregion // ILogControl Implementation

		#region Eventhandling clicked/doubleclicked/mousedown/...
		
		/// <summary>
		/// Event handler for the 'Click' event raised by the ListView.
		/// </summary>
		/// <param name="sender">Sender object</param>
		/// <param name="e">Event arguments</param>
		private void clicked(object sender, EventArgs e)
		{
			try
			{
                this.addTaskClicked = false;
                // Click carries no position, so the one kept by mouseDown is used; nothing happens
                // before the first press.
                if (mouseArgs != null)
				{
					ListViewItem lvi = listView1.GetItemAt(mouseArgs.X, mouseArgs.Y);
					bool leftBtn = (mouseArgs.Button == MouseButtons.Left);
					if (lvi != null)
					{
						if (!ReadOnly && listView1.DisplayFirstRow && lvi.Index == 0)
						{
							listView1.SelectedItems.Clear();
							listView1.FirstRow.Selected = true;
							// Column 2 holds the focus check box of the prompt row, column 3 its
							// description.
							bool episodeOcc = listView1.isInside(mouseArgs.X, mouseArgs.Y, lvi.Index, 2);
							bool descriptionOcc = listView1.isInside(mouseArgs.X, mouseArgs.Y, lvi.Index, 3);
							if (leftBtn && episodeOcc)
							{
								listView1.FirstLineFocusChecked = !listView1.FirstLineFocusChecked;
								// Only that cell is repainted to show the new check state.
								listView1.Invalidate(listView1.GetSubItemRectangle(0, 2)); // Refresh col number 2.
							}
							else if (leftBtn)
							{
								if (descriptionOcc)
								{
									editFirstLineTextBox();
								}
							}
						}
						else if (editingNewTask)
						{
							AddChangeTask();
							EndEditNewTask();
						}
					}
				}
			}
			catch (Exception exc)
			{
				CReports.ReportError(exc);
			}
		} // End clicked

		/// <summary>
		/// Event handler for the 'DoubleClick' event raised by the ListView.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void doubleClicked(object sender, EventArgs e)
		{
			try
            {
                this.addTaskClicked = false;
                if (mouseArgs != null)
				{
					ListViewItem lvi = listView1.GetItemAt(mouseArgs.X, mouseArgs.Y);
					MouseButtons mouseButton = mouseArgs.Button;
					if (lvi != null)
					{
						if (!ReadOnly && listView1.DisplayFirstRow && lvi.Index == 0)
						{
							// A double click on the prompt row acts as a single click, so it never
							// navigates.
							clicked(sender, e);
						}
						else
						{
							if (editingNewTask == true)
							{
								AddChangeTask();
								EndEditNewTask();
							}
							this.listView1.SelectedItems.Clear();
							this.listView1.Items[lvi.Index].Selected = true;
							TaskListItemBase tli = (TaskListItemBase)listView1.Items[lvi.Index].Tag;
							if (tli.NavigationInfo != null)
							{
								LogManager.NavigateItem(tli);
							}
						}
					}
				}
			}
			catch (Exception exc)
			{
				CReports.ReportError(exc);
			}
		} // End doubleClicked

		/// <summary>
		/// Mouse down event handler.
		/// </summary>
		/// <param name="system"></param>
		/// <param name="e"></param>
		private void mouseDown(object system, MouseEventArgs e)
		{
			try
			{
                this.mouseArgs = e;
                ListViewItem lvi = listView1.GetItemAt(mouseArgs.X, mouseArgs.Y);
                // Pressing in empty space ends a pending new task edit, adding the task when text
                // is present.
                if (lvi == null && editingNewTask && !textBox.Focused)
                {
                    // Mouse pressed in an empty area -> End task description editing
                    AddChangeTask();
                    if (editingNewTask == true) { EndEditNewTask(); }
				} // End if

			}
			catch (Exception exc)
			{
				CReports.ReportError(exc);
			}
		} // End mouseDown

		/// <summary>
		/// Event handler for the 'MouseUp' event raised by the ListView.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void mouseUp(object system, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right && listView1.SelectedItems.Count > 0)
			{
				// No context menu while a cell is being edited in place.
				if (listView1.IsInInLineEditing == false)
				{
					ShowContextMenu(e.X, e.Y);
				}
			}
		} // End mouseUp

        /// <summary>
        /// Mouse-move event handler for the list view.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                string ttt = null; // ToolTip Text
                ListViewItem item = listView1.GetItemAt(e.X, e.Y);

                if (!listView1.IsInInLineEditing && item != null)
                {
                    TaskListItemBase logItem = listView1.Items[item.Index].Tag as TaskListItemBase;

                    if (logItem != null)
                    {
                        if (listView1.isInside(e.X, e.Y, item.Index, 3))
                        {
                            // Calculate whether the text is long enough to wrap into several rows
                            Graphics g = Graphics.FromHwnd(listView1.Handle);
                            // The description tooltip only shows when the text is wider than the
                            // column.
                            if (g.MeasureString(logItem.Description, item.Font).Width > listView1.Columns[3].Width)
                            {
                                ttt = logItem.Description;
                            }

                        }
                        else if (listView1.isInside(e.X, e.Y, item.Index, 1))
                        {
                            ttt = logItem.IconToolTip;
                        }
                        else if (listView1.isInside(e.X, e.Y, item.Index, 2))
                        {
                            ttt =  logItem.CanNavigate ? "Double-click to find issue" : null;
                        }
                    }
                } // End if

                // The tooltip is set only when its text changes, so moving the mouse does not
                // reset it on every move.
                if (String.Compare(_lastTooltipText, ttt) != 0)
                {
                    // Set the tooltip - empty tooltip will remove the existing one
                    m_ToolTip.SetToolTip(listView1, ttt);
                    _lastTooltipText = ttt;
				}
			} //End Try
			catch (Exception exc)
			{
				CReports.ReportError(exc);
			}
		} // End mouseMove
		#endregion // Eventhandling clicked/doubleclicked/mousedown/...
	} // End class TaskListControl
} // End namespace ELDENIA.ADK.UI.ToolWindows
