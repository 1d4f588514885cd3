namespace ELDENIA.ADK.UI.Explorer
{
	using System;
	using System.ComponentModel;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;

	using ComCtrlsNet;

	using ELDENIA.ADK.Base;
	using ELDENIA.ADK.UI.BusinessClasses;
	using ELDENIA.ADK.UI.RenderClasses;
	using ELDENIA.ADK.UI.Services;

	/// Thin wrapper around the TreeView which adds drag and drop source and target support,
	/// also while a node label is edited.
	public class ExplorerTree : TreeView, IDataSourceControl, IDataTargetControl, IDataTargetItem,
																						 ELDENIA.ADK.UI.RenderClasses.IRCTreeViewExtension
	{
		/// <summary>
		/// Win32 message identifiers used to drive the label edit text box directly.
		/// </summary>
		private const int EM_GETSEL = 0x00B0;
		private const int WM_CTLCOLOREDIT = 0x0133;
		private const int WM_LBUTTONDBLCLK = 0x0203;
		private const int WM_CUT = 0x0300;
		private const int WM_COPY = 0x0301;
		private const int WM_PASTE = 0x0302;

		public event DTOContextChangedEventHandler SourceContextChanged;
		public event DTOContextChangedEventHandler TargetContextChanged;
		public event ExplorerTreeGetSourceEffectsEventHandler GetSourceEffectsEvent;
		public event ExplorerTreeCreateDataObjectEventHandler CreateDataObjectEvent;
		public event ExplorerTreeTransferDataEventHandler TransferDataEvent;

		/// <summary>
		/// True from a non-cancelled BeforeLabelEdit until AfterLabelEdit. While it is set, drag,
		/// drop and clipboard go to the edit text box instead of the node.
		/// </summary>
		bool _isLabelEdited;

		// customized textbox
		IntPtr _textBoxHandle = IntPtr.Zero;
		System.Windows.Forms.Control _ExplorerControl;
		TextBoxNativeWindow _textBoxNW;

		/// <summary>
		/// Set through IRCTreeViewExtension while the tree is being updated, so selection changes
		/// raise no events.
		/// </summary>
		bool SuspendEvents = false;

		public ExplorerTree()
		{
		}
		public ExplorerTree(Control ExplorerControl)
		{
			this._ExplorerControl = ExplorerControl;
		}

		#region IROTreeWndDataSource Members

		public DragDropEffects GetSourceEffects()
		{
			//A TextBox in a standard Control can be edited (label editing in Treeview)
			//While a label is edited, the selected text of the inner TextBox is the drag source.
			DragDropEffects sourceEffects;
			sourceEffects = DragDropEffects.None;
			if (this._isLabelEdited)
			{
				if (this._textBoxHandle != (IntPtr)0)
				{
					uint lowSelectMark = 0;
					uint hiSelectMark = 0;
					// EM_GETSEL writes the selection start and end positions into the two
					// references.
					User32.SendMessage(this._textBoxHandle, EM_GETSEL, ref lowSelectMark, ref hiSelectMark);
					// Only a non-empty selection can be dragged
					if (lowSelectMark != hiSelectMark)
					{
						sourceEffects = DragDropEffects.Move |
							DragDropEffects.Copy;
					}
				}
				// All other child controls are standard controls and no texts
				else
				{
					sourceEffects = DragDropEffects.None;
				}
			}
			else
			{
				RCBase selRC = this.SelectedNode as RCBase;
				if (selRC != null)
				{
					// Handlers may replace SourceEffects. Without a handler the result stays None.
					ExplorerTreeGetSourceEffectsArgs dtoGSEArgs = new ExplorerTreeGetSourceEffectsArgs(selRC, sourceEffects);
					OnGetSourceEffects(dtoGSEArgs);
					sourceEffects = dtoGSEArgs.SourceEffects;
				}
			}
			return sourceEffects;
		}
		protected void OnGetSourceEffects(ExplorerTreeGetSourceEffectsArgs e)
		{
			if (this.GetSourceEffectsEvent != null)
			{
				this.GetSourceEffectsEvent(this, e);
			}
		}
		protected void OnCreateDataObject(ExplorerTreeCreateDataObjectDataArgs e)
		{
			if (this.CreateDataObjectEvent != null)
			{
				this.CreateDataObjectEvent(this, e);
			}
		}

		/// <summary>
		/// ctx changes
		/// source methodes
		/// </summary>
		/// <param name="requestedOperation"></param>
		/// <returns></returns>
		public DataObject CreateDataObject(DragDropEffects requestedOperation)
		{
			//Workaround: When the label of a node is in edit mode, the TreeView doesn't
			//interference into drag and drop top management. So it's a job of the child-control
			//in this case a simple Textbox to support drag and drop.
			if (this._isLabelEdited)
			{
				if (this._textBoxHandle != (IntPtr)0)
				{
					// While editing, the text goes through the clipboard, and null is returned as
					// the data object. Any value other than exactly Copy or Move sends nothing.
					switch (requestedOperation)
					{
						case DragDropEffects.Copy:
							User32.SendMessage(this._textBoxHandle, WM_COPY, 0, 0);
							break;
						case DragDropEffects.Move:
							User32.SendMessage(this._textBoxHandle, WM_CUT, 0, 0);
							break;
					}
				}
				return null;
			}
			else
			{
				RCBase selRC = this.SelectedNode as RCBase;
				// A data object is requested only for nodes with an SCReference. The result is
				// whatever the handlers set, and null if there are none.
				if (selRC != null && selRC.SCReference != null)
				{
					ExplorerTreeCreateDataObjectDataArgs dtoCDOArgs = new ExplorerTreeCreateDataObjectDataArgs(selRC, requestedOperation, null);
					OnCreateDataObject(dtoCDOArgs);
					return dtoCDOArgs.DataObject;
				}
				return null;
			}
		}

		#endregion

		#region IROTreeWndDataTarget Members
		protected void OnTransferData(ExplorerTreeTransferDataArgs e)
		{
			if (this.TransferDataEvent != null)
			{
				this.TransferDataEvent(this, e);
			}
		}
		#endregion

		#region IROTreeWndDataTargetExt Members
		internal void OnSourceContextChange()
		{
			if (this.SourceContextChanged != null)
			{
				this.SourceContextChanged(this, EventArgs.Empty);
			}
		}

		#endregion

		#region IROTreeWndDataTargetExt Members

		public System.Windows.Forms.DragDropEffects GetTargetEffects(System.Windows.Forms.IDataObject data)
		{
			// Workaround: When the label of a node is in edit mode, the TreeView doesn't
			// interference into drag and drop top management. So it's a job of the child-control
			// in this case a simple Textbox to support drag and drop.
			RCBase selRC = this.SelectedNode as RCBase;
			if (this._isLabelEdited)
			{
				if (this._textBoxHandle != (IntPtr)0)
				{
					// While editing, only string data is accepted.
					if (data != null && data.GetDataPresent(typeof(string)))
					{
						return (DragDropEffects.Move |
							DragDropEffects.Copy);
					}
				}
				return DragDropEffects.None;
			}
			else
			{
				if (selRC != null && selRC.SCReference != null)
				{
					// Outside label editing, the decision belongs to the selected node's
					// SCReference, and only if it implements IDataTargetItem.
					IDataTargetItem dtItem = selRC.SCReference as IDataTargetItem;
					if (dtItem != null)
					{
						return dtItem.GetTargetEffects(data);
					}
				}
			}
			return DragDropEffects.None;
		}

		void IDataTargetItem.TransferData(TransferDataDTArgs tda)
		{
			// Workaround: When the label of a node is in edit mode, the TreeView doesn't
			// interference into drag and drop top management. So it's a job of the child-control
			// in this case a simple Textbox to support drag and drop.
			RCBase selRC = this.SelectedNode as RCBase;
			if (this._isLabelEdited)
			{
				//In current implementation it should be a textbox
				if (this._textBoxHandle != (IntPtr)0)
				{
					// WM_PASTE inserts the clipboard content into the edit box; tda itself is not
					// read here.
					User32.SendMessage(this._textBoxHandle, WM_PASTE, 0, 0);
					return;
				}
			}
			else
			{
				if (selRC != null)
				{
					ExplorerTreeTransferDataArgs dtTDA = new ExplorerTreeTransferDataArgs(selRC, tda);
					OnTransferData(dtTDA);
				}
			}
		}

		internal void OnTargetContextChange()
		{
			if (this.TargetContextChanged != null)
			{
				this.TargetContextChanged(this, new EventArgs());
			}
		}

		#endregion

		#region Layer2

		internal System.Windows.Forms.DataObject CopyItem()
		{
			// Look for all focused controls
			System.Windows.Forms.Control currControl = this.GetFocusedControl(this);

			// Copy text in common controls is supported by a simple CopyFromStandardControl.
			System.Windows.Forms.DataObject dtoresult = null;
			if (currControl != null)
			{
				dtoresult = DtoHelper.CopyFromStandardControl(currControl);
			}
			return dtoresult;
		}

		internal System.Windows.Forms.DataObject CutItem()
		{
			// Look for all focused controls
			System.Windows.Forms.Control currControl = this.GetFocusedControl(this);
			return DtoHelper.CutFromStandardControl(currControl);
		}

		internal void PasteItem()
		{
			System.Windows.Forms.DataObject clpDTO = System.Windows.Forms.Clipboard.GetDataObject() as System.Windows.Forms.DataObject;
			// Look for all focused controls
			System.Windows.Forms.Control currControl = GetFocusedControl(this);
			DtoHelper.PasteToStandardControl(currControl, clpDTO);
		}

		/// <summary>
		/// Return the child of given control which is focused. This is done by a
		/// recursive method. If no focused control is there the very first in hierarchy
		/// is returned.
		/// </summary>
		/// <param name="fromCtrl"></param>
		/// <returns></returns>
		private System.Windows.Forms.Control GetFocusedControl(System.Windows.Forms.Control fromCtrl)
		{
			// do recursive look up while there is a focused control
			foreach (System.Windows.Forms.Control ctrl in fromCtrl.Controls)
			{
				if (ctrl.ContainsFocus)
				{
					return GetFocusedControl(ctrl);
				}
			}
			return fromCtrl;
		}

		#endregion Layer2

		#region Layer3

		#region Methods

		/// <summary>
		/// Triggers when the selection changes to signal all listeners.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnAfterSelect(TreeViewEventArgs e)
		{
			// If the tree view is currently receiving an update do not fire the select event
			if (SuspendEvents != true)
			{
				base.OnAfterSelect (e);

				// Also notify the source and target context listeners.
				OnSourceContextChange();
				OnTargetContextChange();
			}
		}

		/// <summary>
		/// Triggers when the TreeView item gets updated with new text
		/// </summary>
		/// <param name="e"></param>
		protected override void OnAfterLabelEdit(NodeLabelEditEventArgs e)
		{
			base.OnAfterLabelEdit (e);

			// Workaround: The handle of the TextBox inside of the TreeView control is reset here
			// and assigned again on WM_CTLCOLOREDIT. (in the WndProc Method)
			this._isLabelEdited = false;
			this._textBoxHandle = IntPtr.Zero;

			OnSourceContextChange();
			// Now it allows the node item to be changed what means changes in the target context. 
			OnTargetContextChange();
		}

		/// <summary>
		/// Triggers before the TreeView item label gets edited
		/// </summary>
		/// <param name="e"></param>
		protected override void OnBeforeLabelEdit(NodeLabelEditEventArgs e)
		{
			base.OnBeforeLabelEdit (e);
			// Workaround: The handle of the TextBox inside of the TreeView control is assigned
			// after OnBeforeLabelEdit on WM_CTLCOLOREDIT. (in the WndProc Method)
			if (!e.CancelEdit)
			{
				this._isLabelEdited = true;
			}
			OnSourceContextChange();
			// Now it allows the node item to be changed what means changes in the target context. 
			OnTargetContextChange();
		}

		/// <summary>
		/// Called when the tree gets the focus.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter (e);
		}

		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave (e);
			// have to refresh toolbar and menu items because focus has been lost
			OnSourceContextChange();
			OnTargetContextChange();
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded (e);
		}

		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			// Workaround: (#5978) It is not possible to open for example an editor window when
			// a node is selected and single clicking on this node a second time. Even if the DoubleClick event is
			// fired by the Operation System, the default processing is wrong. This workaround,
			// ensures the processing of the OnDoubleClick method in this case. If one call the
			// base.WndProcess(ref m); the event OnDoubleClick will not be triggered. I have no
			// idea why that case occure.
			if ( m.Msg  == WM_LBUTTONDBLCLK && this.SelectedNode is RCBase && ((RCBase)this.SelectedNode).ExpandOnDoubleClick == false )
			{
				// Call standard behaviour, so no WndProc is needed.
				this.OnDoubleClick(new System.EventArgs());
				return;
			}

			// The base call comes first, so the edit box already exists when its handle is taken
			// below.
			base.WndProc(ref m);
			switch (m.Msg)
			{
				// This message is sent by the inner text box of a treeview item while its
				// label is edited
				case WM_CTLCOLOREDIT:
					// Workaround: Hook the text box to overwrite its behaviours while label editing
					if (this._textBoxHandle == (IntPtr)0)
					{
						this._textBoxHandle = m.LParam;
						this._textBoxNW = new TextBoxNativeWindow(this._textBoxHandle, this);
					}
					OnSourceContextChange();
					OnTargetContextChange();
					break;
			}
		}
		#endregion Methods

		#endregion Layer3

		#region Log

		/// <summary>
		/// Calls to this method are removed unless LOGEXPLORERTREE is defined.
		/// </summary>
		[
			System.Diagnostics.Conditional("LOGEXPLORERTREE")
		]
		internal static void LogWriteLine( object obj, string method, params string[] messages)
		{
		}
		
		#endregion Log

		#region IRCTreeViewExtension Members

		/// <summary>
		/// Paired with the public ResumeEvents below; the two must be balanced, or AfterSelect
		/// stays silent.
		/// </summary>
		void ELDENIA.ADK.UI.RenderClasses.IRCTreeViewExtension.SuspendEvents()
		{
			this.SuspendEvents = true;
		}

		public void ResumeEvents()
		{
			this.SuspendEvents = false;
		}

		#endregion

		public delegate void ExplorerTreeCreateDataObjectEventHandler(object sender, ExplorerTreeCreateDataObjectDataArgs e);
		public delegate void ExplorerTreeGetSourceEffectsEventHandler(object sender, ExplorerTreeGetSourceEffectsArgs e);
		public delegate void ExplorerTreeTransferDataEventHandler(object sender, ExplorerTreeTransferDataArgs e);
	}

	#region NativeWindows

	/// <summary>
	/// Hooks the label edit text box of the ExplorerTree.
	/// </summary>
	public class TextBoxNativeWindow : NativeWindow
	{
		private const int EM_GETSEL = 0x00B0;
		private const int WM_KEYUP = 0x0101;
		private const int WM_LBUTTONUP = 0x0202;
		private const int WM_RBUTTONUP = 0x0205;
		private const int WM_MBUTTONUP = 0x0208;
		private const int WM_PASTE = 0x0302;

		private ExplorerTree _explorerTree;

		/// <summary>
		/// AssignHandle subclasses the existing edit window, so its messages pass through WndProc
		/// below.
		/// </summary>
		public TextBoxNativeWindow(IntPtr handle, ExplorerTree explorerTree) : base()
		{
			this.AssignHandle(handle);
			this._explorerTree = explorerTree;
		}

		/// <summary>
		/// Workaround: When the label of a node is in edit mode, the TreeView doesn't
		/// interference into drag and drop top management. So it's a job of the child-control
		/// in this case a simple Textbox to support drag and drop.
		/// </summary>
		/// <param name="m"></param>
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			// The base call comes first, so the text box has already changed its text or selection
			// when listeners query the contexts.
			base.WndProc (ref m);
			// TextBox messages
			switch(m.Msg)
			{
				case WM_KEYUP:
				{
					// Workaround: Because of a bug. E. g. if the whole text is selected, it can be copyied without a selection.
					// In addition, it's not able to paste. The following way of text selection happens after the key down
					// event, when the text context changes. I know it's dirty, but it works.
					uint lowSelectMark = 0;
					uint hiSelectMark = 0;
					User32.SendMessage(this.Handle, EM_GETSEL, ref lowSelectMark, ref hiSelectMark);
					// Trigger drag and drop context updates
					this._explorerTree.OnSourceContextChange();
				}
					break;
				// To Target
				case WM_PASTE:
					// Trigger drag and drop context updates
					this._explorerTree.OnTargetContextChange();
					break;
				// To source
				case WM_LBUTTONUP:
				case WM_RBUTTONUP:
				case WM_MBUTTONUP:
					// Trigger drag and drop context updates
					this._explorerTree.OnSourceContextChange();
					break;
			}
		}
	}

	#endregion
}
