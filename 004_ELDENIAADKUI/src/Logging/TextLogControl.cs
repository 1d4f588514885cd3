using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
	#region TextLogControl

	/// <summary>
	/// Simple control that displays text based logs. Also its possible to navigate to an item in the log.
	/// </summary>
	public class TextLogControl : RichTextBox, ITextLogControl
	{
		private System.ComponentModel.Container components = null;
		protected ILogManager m_LogManager;

		public TextLogControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			InitializeControl();

			// Initialize log manager:
			InitializeLogManager(new LogManager());
		}

		/// <summary>
		/// A null manager is replaced by a new LogManager, so LogManager is never null after
		/// construction.
		/// </summary>
		public TextLogControl(LogManager logManager)
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			InitializeControl();

			// Initialize log manager:
			if(logManager == null)
			{
				InitializeLogManager(new LogManager());
			}
			else
			{
				InitializeLogManager(logManager);
			}
		}

		// Scrolling controls, the import for Microsoft's SendMessage
		[System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint="SendMessage", CharSet=System.Runtime.InteropServices.CharSet.Auto)] 
		public static extern uint SendMessage(IntPtr hWnd, Int32 Msg, uint wParam, uint lParam);

		// Constants for several operations on the RichTextBox, they're formed this way to make them easier to see in code.
		const int WM_HSCROLL = 0x114;		// Horizontal scroll message.
		const int WM_VSCROLL = 0x115;		// Vertical scroll message.


		#region ScrollbarScrollCodes

		/// <summary>
		/// Scroll bar request codes used with the WM_HSCROLL and WM_VSCROLL messages, as defined in WINUSER.H.
		/// </summary>
		public enum ScrollbarScrollCodes
		{
			/// <summary>
			/// Use with WM_VSCROLL to scroll to the bottom.
			/// </summary>
			SB_BOTTOM = 7,
			/// <summary>
			/// Use with WM_HSCROLL to scroll to the far left.
			/// </summary>
			SB_LEFT = 6,
			/// <summary>
			/// Use with WM_VSCROLL to scroll down one line.
			/// </summary>
			SB_LINEDOWN = 1, 
			/// <summary>
			/// Use with WM_HSCROLL to scroll left one unit.
			/// </summary>
			SB_LINELEFT = 0, 
			/// <summary>
			/// Use with WM_HSCROLL to scroll right one unit.
			/// </summary>
			SB_LINERIGHT = 1,
			/// <summary>
			/// Use with WM_VSCROLL to scroll up one line.
			/// </summary>
			SB_LINEUP = 0, 
			/// <summary>
			/// Use with WM_VSCROLL to scroll down one page.
			/// </summary>
			SB_PAGEDOWN = 3, 
			/// <summary>
			/// Use with WM_HSCROLL to scroll left one page.
			/// </summary>
			SB_PAGELEFT = 2,
			/// <summary>
			/// Use with WM_HSCROLL to scroll right one page.
			/// </summary>
			SB_PAGERIGHT = 3, 
			/// <summary>
			/// Use with WM_VSCROLL to scroll up one page.
			/// </summary>
			SB_PAGEUP = 2,
			/// <summary>
			/// Use with WM_HSCROLL to scroll to the far right.
			/// </summary>
			SB_RIGHT = 7,
			/// <summary>
			/// Scrolls to the absolute thumb position.
			/// </summary>
			SB_THUMBPOSITION = 4,
			/// <summary>
			/// The thumb is being dragged to the specified position.
			/// </summary>
			SB_THUMBTRACK = 5,
			/// <summary>
			/// Use with WM_VSCROLL to scroll to the top.
			/// </summary>
			SB_TOP = 6,
			/// <summary>
			/// terminates scrolling.
			/// </summary>
			SB_ENDSCROLL = 8,
		}

		#endregion // ScrollbarScrollCodes

		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				InitializeLogManager(null);
				if( components != null )
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeControl()
		{
			// Keeps the selection highlighted while another control has focus, so the text being
			// copied stays visible.
			HideSelection = false;
			AcceptsTab = true;
			MaxLength = 0;
			Font = new Font("Courier New", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(238)));
			ReadOnly = true;
			// Each log line stays one text line, so line indices from GetLineFromCharIndex match
			// the row counts summed in GetLogItemByRowIndex.
			WordWrap = false;
			// Enables the DoubleClick event used for navigation.
			SetStyle(ControlStyles.StandardClick|ControlStyles.StandardDoubleClick, true);
			MouseDown += new MouseEventHandler(TextLogControl_MouseDown);
			DoubleClick += new EventHandler(TextLogControl_DoubleClick);
			SelectionChanged += new EventHandler(TextLogControl_SelectionChanged);
		}

		private void InitializeLogManager(ILogManager manager)
		{
			if(m_LogManager != null)
			{
				m_LogManager.ItemAdded-=new ItemAddedHandler(LogManager_ItemAdded);
				m_LogManager.Cleared-=new EventHandler(LogManager_Cleared);
			}
			// A null argument gets a fresh LogManager; the same handlers are attached either way.
			m_LogManager = (manager!=null) ? manager : new LogManager();
			m_LogManager.ItemAdded+=new ItemAddedHandler(LogManager_ItemAdded);
			m_LogManager.Cleared+=new EventHandler(LogManager_Cleared);
		}

		/// <summary>
		/// Writes text to log window
		/// </summary>
		/// <param name="text">Text string</param>
		protected void WriteText(string text)
		{
			// Collapse the selection before moving to the end, so the new text is inserted there
			// and no user-selected text is replaced.
			SelectionLength = 0;
			SelectionStart = Text.Length;
			SelectedText = text;

			// Scroll to the far left and to the bottom so the start of the newest entry stays in
			// view.
			SendMessage(Handle, WM_HSCROLL, (uint)ScrollbarScrollCodes.SB_LEFT, (uint)0);
			SendMessage(Handle, WM_VSCROLL, (uint)ScrollbarScrollCodes.SB_BOTTOM, (uint)0);

		}

		/// <summary>
		/// Writes text to log window and appends crlf
		/// </summary>
		/// <param name="text">Text string</param>
		protected void WriteTextLine(string text)
		{
			// CRLF ends each message on its own line.
			this.WriteText(text + "\r\n");
		}

		protected bool NavigateRow(int rowIndex)
		{
			bool retVal = false;
			LogItemBase item = GetLogItemByRowIndex(rowIndex);
			if(item != null)
			{
				if(item.CanNavigate)
				{
					retVal = LogManager.NavigateItem(item);
				}
			}
			return retVal;
		}

		/// <summary>
		/// Maps a text line to the item covering it. row starts at -1, so each running sum is that
		/// item's last row. RowCounts 2, 1, 3 cover rows 0-1, 2 and 3-5, so index 4 gives the third
		/// item. A negative index or one past the last row gives null.
		/// </summary>
		protected LogItemBase GetLogItemByRowIndex(int index)
		{
			LogItemBase retVal = null;
			if(index >= 0)
			{
				if(LogManager.Items !=null && LogManager.Items.Count > 0)
				{
					int row = -1;
					for(int i = 0; i < LogManager.Items.Count; i++)
					{
						LogItemBase item = LogManager.Items[i];
						row+=item.RowCount;
						if(index <= row)
						{
							retVal = item;
							break;
						}
					}
				}
			}
			return retVal;
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion // Component Designer generated code

		#region ILogControl Members

		/// <summary>
		/// Only one LogManager at time is possible.
		/// </summary>
		public ILogManager LogManager
		{
			get { return this.m_LogManager; }
		}

		public void ClearLog()
		{
			// The text is cleared here, and the lock stops LogManager_Cleared from clearing it
			// again while the manager clears.
			Clear();
			m_ClearOperationLock = true;
			m_LogManager.Clear();
			m_ClearOperationLock = false;
		}

		#endregion

		// Writes the added items to the log.
		private void LogManager_ItemAdded(object sender, ItemAddedArgs args)
		{
			foreach (LogItemBase item in args.Items)
			{
				this.WriteTextLine(item.Message);
			}
		}

		// source was cleared, so clear the log as well
		private bool m_ClearOperationLock = false;
		private void LogManager_Cleared(object sender, EventArgs e)
		{
			// Only clears when the clear started in the manager rather than in ClearLog.
			if(!m_ClearOperationLock)
			{
				Clear();
			}
		}

		/// <summary>
		/// DoubleClick carries no mouse position, so the last MouseDown point is used instead.
		/// </summary>
		private Point m_LastMouseDownPosition;

		private void TextLogControl_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			this.m_LastMouseDownPosition = new Point(e.X, e.Y);
		}
		private void TextLogControl_DoubleClick(object sender, EventArgs e)
		{
			if(LogManager.NavigationService != null)
			{
				try
				{
					// A point past the end of the text maps to its last character, the same index
					// as the client corner when the text ends in view, so the check below skips
					// such clicks.
					int endIndex = GetCharIndexFromPosition(new Point(ClientSize));
					int startIndex = GetCharIndexFromPosition(m_LastMouseDownPosition);
					if(startIndex < endIndex)
					{
						int lineIndex = GetLineFromCharIndex(startIndex);
						NavigateRow(lineIndex);
					}
				}
				catch(Exception)
				{
				}
			}
		}

		private void TextLogControl_SelectionChanged(object sender, EventArgs e)
		{
			// Lets listeners re-query GetSourceEffects, which depends on the selection length.
			this.OnSourceContextChanged();
		}

		#region IDataSourceControl Members

		public DataObject CreateDataObject(DragDropEffects requestedOperation)
		{
			// The selected text is offered under the System.String format name, whatever operation
			// is requested.
			return new DataObject(typeof(System.String).FullName, SelectedText);
		}

		public DragDropEffects GetSourceEffects()
		{
			return (SelectionLength>0) ? (DragDropEffects.Copy) : (DragDropEffects.None);
		}

		private event DTOContextChangedEventHandler associatedContextHandler;
		public event DTOContextChangedEventHandler SourceContextChanged
		{
			add { this.associatedContextHandler += value; }
			remove { this.associatedContextHandler -= value; }
		}

		protected void OnSourceContextChanged()
		{
			if(this.associatedContextHandler != null)
			{ 
				this.associatedContextHandler(this, EventArgs.Empty); 
			}
		}

		#endregion

		#region IDataTargetControl Members

		private event DTOContextChangedEventHandler targetContextChangedHandler;
		public event DTOContextChangedEventHandler TargetContextChanged
		{
			add { this.targetContextChangedHandler += value; }
			remove { this.targetContextChangedHandler -= value; }
		}

		protected void OnTargetContextChanged()
		{
			if(this.targetContextChangedHandler != null)
			{ 
				this.targetContextChangedHandler(this, EventArgs.Empty); 
			}
		}

		public void TransferData(TransferDataDTArgs tda)
		{
		} 

		/// <summary>
		/// This control never accepts incoming data.
		/// </summary>
		public DragDropEffects GetTargetEffects(IDataObject data)
		{
			return DragDropEffects.None;
		}

		#endregion
	}
	#endregion // TextLogControl
}
