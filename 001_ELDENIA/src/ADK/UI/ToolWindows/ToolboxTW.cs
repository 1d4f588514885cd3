/*
 * Shows the toolbox groups supplied by the context root of the active editor's data object, and
 * keeps the toolbox selection in step with the shared Toolbox_SelectedToggleItem state in both
 * directions. Editor-change and application-refresh states reload the groups. After each reload or
 * close, a disabled General group is put back whenever no groups remain. The
 * _suspendStateNotification flag stops a selection applied from incoming state from being
 * published again. The file also holds a resource set that merges several resource streams into
 * one table.
 */
namespace ELDENIA.ADK.UI.ToolWindows
{
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	using ELDENIA.ADK.UI;
	using ELDENIA.ADK.UI.BusinessClasses;
	using ELDENIA.ADK.UI.Editors;
	using ELDENIA.ADK.UI.Services;
	using ELDENIA.ADK.UI.States;
	using ELDENIA.ADK.UI.Registration;

	/// <summary>
	/// Tool window that shows the toolbox groups of the active editor.
	/// </summary>
	[ToolWnd("Toolbox", false, Shortcut.CtrlShiftT)]
	public class ToolboxTW : ToolWindow
	{
		private System.ComponentModel.IContainer components;
		private Toolbox toolbox;
		private ToolboxGroup m_generalGroup;
		CStateServiceProvider _SSP;
		/// <summary>
		/// Set only while SelectedToggleItemHandler applies an incoming selection, so
		/// toolbox_SelectedItemChanged does not publish that selection back.
		/// </summary>
		bool _suspendStateNotification = false;

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.toolbox = new Toolbox();
			this.SuspendLayout();
			// 
			// toolbox
			// 
			this.toolbox.AutoScroll = true;
			this.toolbox.AutoScrollMinSize = new System.Drawing.Size(120, 0);
			this.toolbox.BackColor = System.Drawing.SystemColors.Control;
			this.toolbox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.toolbox.GroupColor = System.Drawing.Color.FromArgb(((System.Byte)(240)), ((System.Byte)(240)), ((System.Byte)(240)));
			this.toolbox.ItemBorderColor = System.Drawing.SystemColors.HotTrack;
			this.toolbox.Location = new System.Drawing.Point(0, 0);
			this.toolbox.MouseOverColor = System.Drawing.SystemColors.GradientActiveCaption;
			this.toolbox.Name = "toolbox";
			this.toolbox.SelectedItem = null;
			this.toolbox.SelectedItemColor = System.Drawing.SystemColors.GradientInactiveCaption;
			this.toolbox.SelectedMouseOverColor = System.Drawing.SystemColors.ActiveCaption;
			this.toolbox.Size = new System.Drawing.Size(150, 150);
			this.toolbox.TabIndex = 0;
			// 
			// ToolboxTW
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Caption = "Toolbox";
			this.Controls.Add(this.toolbox);
			this.DisplayName = "&Toolbox";
			this.Name = "ToolboxTW";
			this.ResumeLayout(false);
		}


		public ToolboxTW(ToolWindowsServiceProvider twsp) : base(twsp)
		{
			_SSP = CStateServiceProvider.Instance;

			this.InitializeComponent();
			this.toolbox.ImageList = GraphicsServiceProvider.Instance.ImageList;

			// subscribe states
			_SSP.SubscribeState(new StateChangeHandler(SelectedToggleItemHandler), typeof(Toolbox_SelectedToggleItem));
			_SSP.SubscribeState(new StateChangeHandler(LastEditorChangeHandler), typeof(EditorWindows_LastEditorChange));
			_SSP.SubscribeState(new StateChangeHandler(ApplicationRefreshHandler), typeof(Application_Refresh));
			toolbox.SelectedItemChanged += new EventHandler(toolbox_SelectedItemChanged);

			toolbox.KeyUp += new KeyEventHandler(toolbox_KeyUp);

			// now add general group
			this.m_generalGroup = new ToolboxGroup("General");
			// Disabled placeholder shown when the active editor offers no toolbox groups.
			ToolboxItem generalItem = new ToolboxItem("There are no suitable items available.", -1, null);
			generalItem.Enabled = false;
			this.m_generalGroup.Items.Add(generalItem);
			this.m_generalGroup.Expanded = true;

			// Called with null, so the switch is skipped and ValidateToolboxContent adds the
			// General group to the still empty toolbox; m_generalGroup must therefore be built
			// before this call.
			this.LastEditorChangeHandler(null);
		}

		private void toolbox_KeyUp(object sender, KeyEventArgs e)
		{
			if ( e.KeyCode == Keys.Escape )
				// toggle back to object
				this.toolbox.SelectedItem = null;
		}

		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if (components != null) 
				{
					// unsubscribe states
					_SSP.UnsubscribeState(new StateChangeHandler(ApplicationRefreshHandler), typeof(Application_Refresh));
					_SSP.UnsubscribeState(new StateChangeHandler(LastEditorChangeHandler), typeof(EditorWindows_LastEditorChange));
					_SSP.UnsubscribeState(new StateChangeHandler(SelectedToggleItemHandler), typeof(Toolbox_SelectedToggleItem));

					toolbox.SelectedItemChanged -= new EventHandler(toolbox_SelectedItemChanged);

					this.toolbox.KeyUp -= new KeyEventHandler(toolbox_KeyUp);

					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		public static ToolboxTW Instance
		{
			get	{	return ToolWindowsServiceProvider.Instance[typeof(ToolboxTW)] as ToolboxTW;	}
		}

		private void toolbox_SelectedItemChanged(object sender, EventArgs e)
		{
			if ( _suspendStateNotification == false )
			{
				// Publishes the selected caption, or null when nothing is selected, through the
				// state service; this window is passed to IgnoreSender before SetState.
				Toolbox_SelectedToggleItem toggleState = new Toolbox_SelectedToggleItem((toolbox.SelectedItem != null) ? toolbox.SelectedItem.Caption : null);
				toggleState.IgnoreSender(this);
				_SSP.SetState(toggleState);
			}
		}

		private void SelectedToggleItemHandler(StateBase state)
		{
			if ( state is Toolbox_SelectedToggleItem )
			{
				Toolbox_SelectedToggleItem toggleState = (Toolbox_SelectedToggleItem)state;

				_suspendStateNotification = true;
				// Null or empty clears the selection. Otherwise the first item in any group whose
				// caption matches case-insensitively is selected, e.g. "label" matches "Label",
				// and no match clears the selection too.
				if ( String.IsNullOrEmpty(toggleState.Value) )
				{
					toolbox.SelectedItem = null;
				}
				else
				{
					ToolboxItem found = null;
					foreach ( ToolboxGroup group in toolbox.Groups.Values )
					{
						foreach ( ToolboxItem item in group.Items )
						{
							if ( String.Compare(toggleState.Value, item.Caption, true) == 0 )
							{
								found = item;
								break;
							}
						}
						if ( found != null )
							break;
					}
					toolbox.SelectedItem = found;
				}
				_suspendStateNotification = false;
			}
			// Runs for every state passed in, even one of another type.
			this.toolbox.Invalidate();
		}

		private void LastEditorChangeHandler(StateBase state)
		{
			if ( state is EditorWindows_LastEditorChange )
			{
				EditorWindows_LastEditorChange editorChange = (EditorWindows_LastEditorChange)state;
				switch ( editorChange.Action )
				{
				case EditorChangeAction.NewDocument:
				case EditorChangeAction.OpenDocument:
				case EditorChangeAction.ActivatedDocument:
					this.LoadToolboxContent();
					break;
				case EditorChangeAction.ClosedDocument:
					EditorWindow newWindow = EditorWindowsServiceProvider.Instance.ActiveEditorWindow;
					// Groups are dropped only when the closed document's ID matches the data
					// object of the editor still reported as active, or when no editor windows
					// remain; ValidateToolboxContent below then restores the General group.
					if ( (newWindow != null && newWindow.DataObject != null && newWindow.DataObject.ID == editorChange.Data.ID ) ||
								(EditorWindowsServiceProvider.Instance.EditorWindows.Count == 0))
			{
				this.toolbox.Groups.Clear();
			}
					break;
				}
			}
			this.ValidateToolboxContent();
		}

		/// <summary>
		/// Clears the groups, then adds each group from the context root keyed by its caption. A
		/// missing window, a data object of another type, a null root or a null group array all
		/// leave the toolbox empty.
		/// </summary>
		private void LoadToolboxContent()
		{
			// clear
			this.toolbox.Groups.Clear();

			// get the active dataobject
			EditorWindow activeEditorWindow = EditorWindowsServiceProvider.Instance.ActiveEditorWindow;
			if ( activeEditorWindow != null )
			{
				BCExplorerBase dataObject = activeEditorWindow.DataObject as BCExplorerBase;
				if ( dataObject != null )
				{
					// get dataroot
					BCExplorerRootBase dataRoot = dataObject.GetContextRoot();
					if ( dataRoot != null )
					{
						// get toolboxgroups of root
						ToolboxGroup[] foundGroups = dataRoot.GetToolboxGroups();
						if ( foundGroups != null )
						{
							// iterate
							foreach ( ToolboxGroup group in foundGroups )
							{
								this.toolbox.Groups.Add(group.Caption, group);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// The toolbox must contain atleast 1 group always
		/// </summary>
		private void ValidateToolboxContent()
		{
			if ( this.toolbox.Groups.Count == 0 )
				this.toolbox.Groups.Add(this.m_generalGroup.Caption, this.m_generalGroup);

			this.toolbox.Invalidate();
		}

		private void ApplicationRefreshHandler(StateBase state)
		{
			this.RefreshToolbox();
		}

		/// <summary>
		/// Reloads and then validates; in the other order, LoadToolboxContent would clear the
		/// General group that validation had just added.
		/// </summary>
		public void RefreshToolbox()
		{
			this.LoadToolboxContent();
			this.ValidateToolboxContent();
		}
	}

	public class PGWResourceSet : System.Resources.ResourceSet
	{
		public PGWResourceSet(params System.IO.Stream[] resStreams)
		{
			if (resStreams == null || resStreams.Length == 0)
				throw new ArgumentNullException("resStreams");
			// Streams are read from last to first, and each ReadResources overwrites existing
			// keys, so for a key present in several streams the value from the earliest stream
			// wins.
			for (int i = resStreams.Length - 1; i >= 0; i--)
			{
				Reader = new System.Resources.ResourceReader(resStreams[i]);
				ReadResources();
			}
		}

		public PGWResourceSet() : base()
		{
		}

		protected override void ReadResources()
		{
			System.Collections.IDictionaryEnumerator dict = Reader.GetEnumerator();
			while (dict.MoveNext())
			{
				Object value = dict.Value;
				Table[dict.Key] = value;
			}
		}
	}

}
