using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ComCtrlsNet
{
	/// <summary>
	/// A details list view that lets a subclass paint each cell (DoListCustomDrawing with the
	/// row in nmcd.dwItemSpec and the column in iSubItem, from NM_CUSTOMDRAW), hooks the messages
	/// of its column header (HeaderHook) and reports its scrolling.
	/// </summary>
	public class ListViewEx : ListView
	{
		/// <summary>
		/// Custom draw return value: the cell was painted, skip the default drawing.
		/// </summary>
		public const int CDRF_SKIPDEFAULT = 4;
		public const int CDRF_DODEFAULT = 0;
		private const int CDRF_NOTIFYITEMDRAW = 0x20;
		private const int CDDS_PREPAINT = 1;
		private const int CDDS_ITEMPREPAINT = 0x10001;
		private const int CDDS_SUBITEM = 0x20000;
		private const int NM_CUSTOMDRAW = -12;

		private HeaderHook _headerHook;
		private bool _customDraw;

		/// <summary>
		/// Subclasses the window of a list view's column header, so a subclass can filter the
		/// header's messages in WndProc.
		/// </summary>
		public class HeaderHook : NativeWindow
		{
			protected ListViewEx _listView;

			public HeaderHook(ListViewEx listView)
			{
				_listView = listView;
			}

			public ListViewEx ListView
			{
				get { return _listView; }
			}
		}

		public ListViewEx()
		{
			View = View.Details;
			FullRowSelect = true;
		}

		/// <summary>
		/// Whether the cells are handed to DoListCustomDrawing (NM_CUSTOMDRAW, or owner drawing on Mono).
		/// </summary>
		public bool CustomDraw
		{
			get { return _customDraw; }
			set
			{
				_customDraw = value;
				if (IsHandleCreated && Type.GetType("Mono.Runtime") != null)
					OwnerDraw = value;
			}
		}

		/// <summary>
		/// The hook of the column header, once the header window exists.
		/// </summary>
		public HeaderHook Header
		{
			get { return _headerHook; }
		}

		/// <summary>
		/// Paints one cell; returns CDRF_SKIPDEFAULT when it did, CDRF_DODEFAULT to leave the cell
		/// to the default drawing.
		/// </summary>
		protected virtual IntPtr DoListCustomDrawing(ref NMLVCUSTOMDRAW lvcd)
		{
			return new IntPtr(CDRF_DODEFAULT);
		}

		protected virtual HeaderHook CreateHeaderHookInstance()
		{
			return new HeaderHook(this);
		}

		protected virtual void OnHorizontalScroll(EventArgs e)
		{
		}

		protected virtual void OnVerticalScroll(EventArgs e)
		{
		}

		/// <summary>
		/// The bounds of a cell in client coordinates.
		/// </summary>
		public Rectangle GetSubItemRect(int row, int column)
		{
			ListViewItem item = Items[row];
			if (column > 0 && column < item.SubItems.Count)
				return item.SubItems[column].Bounds;
			// A cell without its subitem lies where its column lies in the row.
			Rectangle bounds = item.GetBounds(ItemBoundsPortion.Entire);
			for (int i = 0; i < column; i++)
				bounds.X += Columns[i].Width;
			if (column < Columns.Count)
				bounds.Width = Columns[column].Width;
			return bounds;
		}

		public bool IsRowSelected(int row)
		{
			return Items[row].Selected;
		}

		protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e)
		{
			e.DrawDefault = true;
			base.OnDrawColumnHeader(e);
		}

		protected override void OnDrawItem(DrawListViewItemEventArgs e)
		{
			// The cells are painted one by one in OnDrawSubItem.
			base.OnDrawItem(e);
		}

		/// <summary>
		/// Where owner drawing stands in for NM_CUSTOMDRAW, hands each cell to DoListCustomDrawing
		/// with a device context of the paint graphics.
		/// </summary>
		protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
		{
			NMLVCUSTOMDRAW lvcd = new NMLVCUSTOMDRAW();
			lvcd.nmcd.dwItemSpec = e.ItemIndex;
			lvcd.nmcd.rc = new RECT(e.Bounds);
			lvcd.iSubItem = e.ColumnIndex;
			IntPtr result;
			IntPtr hdc = e.Graphics.GetHdc();
			try
			{
				lvcd.nmcd.hdc = hdc;
				result = DoListCustomDrawing(ref lvcd);
				// Mono asks only for the cells that have a subitem; the row's other cells follow its last one.
				if (e.ColumnIndex == e.Item.SubItems.Count - 1)
					for (int column = e.ColumnIndex + 1; column < Columns.Count; column++)
					{
						lvcd.iSubItem = column;
						lvcd.nmcd.rc = new RECT(GetSubItemRect(e.ItemIndex, column));
						DoListCustomDrawing(ref lvcd);
					}
			}
			finally
			{
				e.Graphics.ReleaseHdc(hdc);
			}
			if (result.ToInt32() != CDRF_SKIPDEFAULT)
				e.DrawDefault = true;
			base.OnDrawSubItem(e);
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			// Mono's list view is drawn by managed code and sends no NM_CUSTOMDRAW; there owner
			// drawing brings the cells to DoListCustomDrawing.
			if (_customDraw && Type.GetType("Mono.Runtime") != null)
				OwnerDraw = true;
			IntPtr header = new IntPtr((long)User32.SendMessage(Handle, (int)User32.SendMessages.LVM_GETHEADER, IntPtr.Zero, IntPtr.Zero));
			if (header == IntPtr.Zero)
				header = FindHeaderWindow();
			if (header != IntPtr.Zero)
			{
				_headerHook = CreateHeaderHookInstance();
				_headerHook.AssignHandle(header);
			}
		}

		protected override void OnHandleDestroyed(EventArgs e)
		{
			if (_headerHook != null)
			{
				_headerHook.ReleaseHandle();
				_headerHook = null;
			}
			base.OnHandleDestroyed(e);
		}

		/// <summary>
		/// Where LVM_GETHEADER gets no answer (Mono's managed list view), the header is a child
		/// control that the list view keeps in a private field; its window handle.
		/// </summary>
		private IntPtr FindHeaderWindow()
		{
			System.Reflection.FieldInfo field = typeof(ListView).GetField("header_control",
				System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
			Control header = field == null ? null : field.GetValue(this) as Control;
			return header == null ? IntPtr.Zero : header.Handle;
		}

		protected override void WndProc(ref Message m)
		{
			if (_customDraw && m.Msg == (int)MSG.OCM_NOTIFY && ((NMHDR)Marshal.PtrToStructure(m.LParam, typeof(NMHDR))).code == NM_CUSTOMDRAW)
			{
				NMLVCUSTOMDRAW lvcd = (NMLVCUSTOMDRAW)Marshal.PtrToStructure(m.LParam, typeof(NMLVCUSTOMDRAW));
				switch (lvcd.nmcd.dwDrawStage)
				{
					case CDDS_PREPAINT:
					case CDDS_ITEMPREPAINT:
						// Asks for a notice per item, then per cell.
						m.Result = new IntPtr(CDRF_NOTIFYITEMDRAW);
						return;
					case CDDS_ITEMPREPAINT | CDDS_SUBITEM:
						m.Result = DoListCustomDrawing(ref lvcd);
						return;
				}
			}
			base.WndProc(ref m);
			if (m.Msg == (int)User32.WindowsMessages.WM_HSCROLL)
				OnHorizontalScroll(EventArgs.Empty);
			else if (m.Msg == (int)User32.WindowsMessages.WM_VSCROLL)
				OnVerticalScroll(EventArgs.Empty);
		}
	}
}
