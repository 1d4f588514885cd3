/*
 * Declares managed entry points into user32.dll through P/Invoke. They cover creating and placing
 * windows, sending and posting messages to common controls, the message loop, painting, caret,
 * clipboard, menu and hook calls, plus the message and scroll-bar numbers those calls use. Most
 * members are bare extern declarations. A few public wrappers either pick a 32-bit or 64-bit
 * export from IntPtr.Size or pack two ints into a POINT before calling a private import. The class
 * keeps no state, so calls need no particular order except where Win32 itself pairs them.
 */
using System;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// Every member is static or a nested type, so callers use the class by name, as in
	/// User32.SendMessage(...), and never need an instance.
	/// </summary>
	public class User32
	{
		/// <summary>
		/// Every import below names this constant, and being protected it is also visible to
		/// derived classes.
		/// </summary>
		protected const string
			_USER32FILE = "user32.dll";

		/// <summary>
		/// Returns the new window's handle, or zero if creation fails; a created window is later
		/// released with DestroyWindow.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="CreateWindowEx", CharSet=CharSet.Auto)]		
		public static extern IntPtr CreateWindowEx(uint dwExStyle, string lpClassName,
			string lpWindowName,uint dwStyle,
			int x,int y,int nWidth,int nHeight, 
			IntPtr hWndParent,IntPtr hMenu,IntPtr hInstance, int lpParam);

		[DllImport(_USER32FILE, EntryPoint="DestroyWindow", CharSet=CharSet.Auto)]		
		public static extern bool DestroyWindow(IntPtr hWnd);

		/// <summary>
		/// A 64-bit process binds GetWindowLongPtr, so the returned IntPtr carries the full pointer
		/// width; a 32-bit process binds GetWindowLong, since user32 exports no Ptr entry point
		/// there.
		/// </summary>
		public static IntPtr GetWindowLongPtr(IntPtr hWnd, int nIndex)
		{
			// The size test runs on every call. In a 64-bit process IntPtr.Size is 8, so
			// _GetWindowLongPtr64 runs and a value above 4 GB comes back whole.
			return IntPtr.Size == 8 ? _GetWindowLongPtr64(hWnd, nIndex) : _GetWindowLong32(hWnd, nIndex);
		}

		[DllImport(_USER32FILE, EntryPoint="GetWindowLongPtr", CharSet=CharSet.Auto)]
		private static extern IntPtr _GetWindowLongPtr64(IntPtr hWnd, int nIndex);

		/// <summary>
		/// The 32-bit export yields a 32-bit value. Typing it as IntPtr matches in width only
		/// because this path runs when IntPtr is 4 bytes.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="GetWindowLong", CharSet=CharSet.Auto)]
		private static extern IntPtr _GetWindowLong32(IntPtr hWnd, int nIndex);

		/// <summary>
		/// Fills the rectangle with the window's bounds in screen coordinates, non-client area
		/// included.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="GetWindowRect" , CharSet=CharSet.Auto)]		
		public static extern bool GetWindowRect(IntPtr hWnd, ref RECT lpRect);
	
		/// <summary>
		/// Lets callers pass two ints. The screen point is packed into a POINT, and the handle of
		/// the window under it comes back, or zero if there is none.
		/// </summary>
		public static nint WindowFromPoint(Int32 X, Int32 Y)
		{
			POINT pt = new POINT() { x = X, y = Y };
			return _WindowFromPoint(pt);
		}

		/// <summary>
		/// ExactSpelling stops the marshaler probing for A or W suffixed names. The native function
		/// takes POINT by value, so it is not declared ref.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "WindowFromPoint", ExactSpelling = true, CharSet = CharSet.Auto)]
		private static extern nint _WindowFromPoint(POINT pt);
	
		[DllImport(_USER32FILE, EntryPoint = "MessageBox", CharSet = CharSet.Auto)]
		public static extern int MessageBox(int h, string m, string c, int type);
	
		/// <summary>
		/// With bRepaint false the window is moved but not repainted, and the caller must
		/// invalidate it.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="MoveWindow", CharSet=CharSet.Auto)]		
		public static extern int MoveWindow(IntPtr hWnd, int X, int Y, int nWidth, int nHeight, bool bRepaint);
		
		/// <summary>
		/// Queues the message and returns at once without waiting for it to be handled, unlike
		/// SendMessage.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="PostMessage", CharSet=CharSet.Auto)]		
		public static extern bool PostMessage(IntPtr hWnd, int Msg, uint wParam, uint lParam);

		[DllImport(_USER32FILE, EntryPoint="RedrawWindow", CharSet=CharSet.Auto)]		
		public static extern bool RedrawWindow(IntPtr hWnd, ref RECT lprcUpdate, IntPtr hrgnUpdate, uint flags);
	
		/// <summary>
		/// All SendMessage overloads bind the same export. The C# argument types decide which one
		/// is used, so only the marshaling of wParam and lParam and the return type differ. A ref
		/// struct lets the control write results back into the caller's variable.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd, int Msg, uint wParam, uint lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern uint SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, IntPtr lParam);
	
		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, ref REBARINFO lParam);

		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, ref REBARBANDINFO lParam);

		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, ref COLORSCHEME lParam);

		/// <summary>
		/// The colour value is passed by value; [In] marks it as copied in only.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, [In] COLORREF lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern uint SendMessage(IntPtr hWnd, int Msg, int wParam, ref RECT lParam);

		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern uint SendMessage(IntPtr hWnd,int Msg,int wParam, ref MARGINS lParam);
		
		/// <summary>
		/// The string is marshaled as a null-terminated buffer, Unicode under CharSet.Auto on
		/// Windows, for messages that read text from lParam.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam,  string lParam);

		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, TOOLINFO_TOOLTIP lParam);

		[DllImport(_USER32FILE, EntryPoint="SendMessage", CharSet=CharSet.Auto)]		
		public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, MSG lParam);

		/// <summary>
		/// Like GetWindowLongPtr above, this binds SetWindowLongPtr on 64-bit, so the full width
		/// of dwNewLong is stored, and SetWindowLong on 32-bit.
		/// </summary>
		public static nint SetWindowLongPtr(nint hWnd, int nIndex, nint dwNewLong)
		{
			// The native call returns the previous value. Zero can mean either failure or that the
			// previous value was zero.
			return IntPtr.Size == 8 ? _SetWindowLongPtr64(hWnd, nIndex, dwNewLong) : _SetWindowLong32(hWnd, nIndex, dwNewLong);
		}

		[DllImport(_USER32FILE, EntryPoint = "SetWindowLongPtr", CharSet = CharSet.Auto)]
		private static extern nint _SetWindowLongPtr64(nint hWnd, int nIndex, nint dwNewLong);

		[DllImport(_USER32FILE, EntryPoint = "SetWindowLong", CharSet = CharSet.Auto)]
		private static extern nint _SetWindowLong32(nint hWnd, int nIndex, nint dwNewLong);

		/// <summary>
		/// uFlags such as SWP_NOSIZE or SWP_NOMOVE make the call ignore the matching arguments.
		/// hWndInsertAfter sets the z-order position.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SetWindowPos", CharSet = CharSet.Auto)]
		public static extern bool SetWindowPos(nint hWnd, nint hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags);

		/// <summary>
		/// The struct's size field must be filled before the call. The control then receives
		/// WM_MOUSELEAVE or WM_MOUSEHOVER as requested.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "TrackMouseEvent", CharSet = CharSet.Auto)]
		public static extern bool TrackMouseEvent(ref TRACKMOUSEEVENT lpEventTrack);

		[DllImport(_USER32FILE, EntryPoint = "WaitMessage", CharSet = CharSet.Auto)]
		public static extern bool WaitMessage();

		/// <summary>
		/// With hInstance zero, cursor is read as the id of a system cursor.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "LoadCursor", CharSet = CharSet.Auto)]
		public static extern nint LoadCursor(nint hInstance, uint cursor);

		[DllImport(_USER32FILE, EntryPoint = "SetCursor", CharSet = CharSet.Auto)]
		public static extern nint SetCursor(nint hCursor);

		/// <summary>
		/// Hiding is counted, so two HideCaret calls need two ShowCaret calls before the caret
		/// shows again.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "HideCaret", CharSet = CharSet.Auto)]
		public static extern bool HideCaret(nint hWnd);

		/// <summary>
		/// This int-typed pair suits 32-bit values such as style bits. Pointer-sized values go
		/// through GetWindowLongPtr and SetWindowLongPtr above.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetWindowLong",CharSet = CharSet.Auto)]
		public static extern int GetWindowLong(nint hWnd, int nIndex);

		[DllImport(_USER32FILE, EntryPoint = "SetWindowLong", CharSet = CharSet.Auto)]
		public static extern int SetWindowLong(nint hWnd, int nIndex, int newLong);

		/// <summary>
		/// For actions that return a number, the result is written into bRetValue.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SystemParametersInfo", CharSet = CharSet.Auto)]
		public static extern bool SystemParametersInfo(uint uiAction, uint uiParam, ref int bRetValue, uint fWinINI);
		
		/// <summary>
		/// dwTime is the animation length in milliseconds.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "AnimateWindow", CharSet = CharSet.Auto)]
		public static extern bool AnimateWindow(nint hWnd, uint dwTime, uint dwFlags);

		[DllImport(_USER32FILE, EntryPoint = "InvalidateRect", CharSet = CharSet.Auto)]
		public static extern bool InvalidateRect(nint hWnd, ref RECT rect, bool erase);

		[DllImport(_USER32FILE, EntryPoint = "GetFocus", CharSet = CharSet.Auto)]
		public static extern nint GetFocus();

		[DllImport(_USER32FILE, EntryPoint = "SetFocus", CharSet = CharSet.Auto)]
		public static extern nint SetFocus(nint hWnd);

		[DllImport(_USER32FILE, EntryPoint = "ReleaseCapture", CharSet = CharSet.Auto)]
		public static extern bool ReleaseCapture();

		/// <summary>
		/// A message loop calls GetMessage or PeekMessage, then TranslateMessage to turn key
		/// presses into character messages, then DispatchMessage to reach the window procedure.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "TranslateMessage", CharSet = CharSet.Auto)]
		public static extern bool TranslateMessage(ref MSG msg);

		[DllImport(_USER32FILE, EntryPoint = "DispatchMessage", CharSet = CharSet.Auto)]
		public static extern bool DispatchMessage(ref MSG msg);

		/// <summary>
		/// With hWnd 0 and both filters 0, messages for any window of the calling thread are taken.
		/// GetMessage blocks until one arrives.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetMessage", CharSet = CharSet.Auto)]
		public static extern bool GetMessage(ref MSG msg, int hWnd, uint wFilterMin, uint wFilterMax);

		/// <summary>
		/// Unlike GetMessage it returns at once. wFlag decides whether the message is removed from
		/// the queue.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "PeekMessage", CharSet = CharSet.Auto)]
		public static extern bool PeekMessage(ref MSG msg, int hWnd, uint wFilterMin, uint wFilterMax, uint wFlag);

		/// <summary>
		/// Called only while handling WM_PAINT, and always paired with EndPaint using the same
		/// PAINTSTRUCT, which releases the device context.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "BeginPaint", CharSet = CharSet.Auto)]
		public static extern nint BeginPaint(nint hWnd, ref PAINTSTRUCT ps);

		[DllImport(_USER32FILE, EntryPoint = "EndPaint", CharSet = CharSet.Auto)]
		public static extern bool EndPaint(nint hWnd, ref PAINTSTRUCT ps);

		/// <summary>
		/// Every device context from GetDC must go back through ReleaseDC with the same window
		/// handle.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetDC", CharSet = CharSet.Auto)]
		public static extern nint GetDC(nint hWnd);

		[DllImport(_USER32FILE, EntryPoint = "ReleaseDC", CharSet = CharSet.Auto)]
		public static extern int ReleaseDC(nint hWnd, nint hDC);

		[DllImport(_USER32FILE, EntryPoint = "ShowWindow", CharSet = CharSet.Auto)]
		public static extern int ShowWindow(nint hWnd, short cmdShow);

		/// <summary>
		/// Applies only to windows created with the WS_EX_LAYERED extended style.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "UpdateLayeredWindow", CharSet = CharSet.Auto)]
		public static extern bool UpdateLayeredWindow(nint hwnd, nint hdcDst, ref POINT pptDst,
			ref SIZE psize, nint hdcSrc, ref POINT pprSrc, int crKey, ref BLENDFUNCTION pblend,
			int dwFlags);

		/// <summary>
		/// Both conversions rewrite the POINT in place through the ref parameter.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "ClientToScreen", CharSet = CharSet.Auto)]
		public static extern bool ClientToScreen(nint hWnd, ref POINT pt);

		[DllImport(_USER32FILE, EntryPoint = "ScreenToClient", CharSet = CharSet.Auto)]
		public static extern bool ScreenToClient(nint hWnd, ref POINT pt);

		[DllImport(_USER32FILE, EntryPoint = "TrackMouseEvent", CharSet = CharSet.Auto)]
		public static extern bool TrackMouseEvent(ref TRACKMOUSEEVENTS tme);

		/// <summary>
		/// After success the system owns the region, so the caller must not delete it.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SetWindowRgn", CharSet = CharSet.Auto)]
		public static extern bool SetWindowRgn(nint hWnd, nint hRgn, bool redraw);

		/// <summary>
		/// The high bit (0x8000) is set while the key is down; the low bit shows toggle state such
		/// as Caps Lock.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetKeyState", CharSet = CharSet.Auto)]
		public static extern ushort GetKeyState(int virtKey);

		[DllImport(_USER32FILE, EntryPoint = "GetParent", CharSet = CharSet.Auto)]
		public static extern nint GetParent(nint hWnd);

		/// <summary>
		/// Drawing is an XOR, so a second call with the same rectangle erases the focus rectangle.
		/// The native function expects a device context handle.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "DrawFocusRect", CharSet = CharSet.Auto)]
		public static extern bool DrawFocusRect(nint hWnd, ref RECT rect);

		/// <summary>
		/// A new caret starts hidden. It is then placed with SetCaretPos and shown with ShowCaret.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "CreateCaret", CharSet = CharSet.Auto)]
		public static extern int CreateCaret(nint hwnd, nint hBitmap, int nWidth, int nHeight);
		
		[DllImport(_USER32FILE, EntryPoint = "GetCaretPos", CharSet = CharSet.Auto)]
		public static extern int GetCaretPos(ref POINT pt);

		[DllImport(_USER32FILE, EntryPoint = "SetCaretPos", CharSet = CharSet.Auto)]
		public static extern int SetCaretPos(int x, int y);

		[DllImport(_USER32FILE, EntryPoint = "ShowCaret", CharSet = CharSet.Auto)]
		public static extern bool ShowCaret(nint hWnd);

		[DllImport(_USER32FILE, EntryPoint = "GetDesktopWindow", CharSet = CharSet.Auto)]
		public static extern nint GetDesktopWindow();

		[DllImport(_USER32FILE, EntryPoint = "UpdateWindow", CharSet = CharSet.Auto)]
		public static extern bool UpdateWindow(nint hWnd);

		[DllImport(_USER32FILE, EntryPoint = "SetForegroundWindow", CharSet = CharSet.Auto)]
		public static extern bool SetForegroundWindow(nint hWnd);

		#region Clipboard Functions
		/// <summary>
		/// The usual order is OpenClipboard, EmptyClipboard, SetClipboardData for each format, then
		/// CloseClipboard. The clipboard stays locked to this process between open and close.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "OpenClipboard", CharSet = CharSet.Auto)]
		public static extern bool OpenClipboard(nint hWndNewOwner);

		[DllImport(_USER32FILE, EntryPoint = "CloseClipboard", CharSet = CharSet.Auto)]
		public static extern bool CloseClipboard();

		[DllImport(_USER32FILE, EntryPoint = "EmptyClipboard", CharSet = CharSet.Auto)]
		public static extern bool EmptyClipboard();

		/// <summary>
		/// After this succeeds the system owns hData.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SetClipboardData", CharSet = CharSet.Auto)]
		public static extern nint SetClipboardData(uint Format, nint hData);

		[DllImport(_USER32FILE, EntryPoint = "SetClipboardViewer")]
		public static extern int SetClipboardViewer(int hWndNewViewer);

		[DllImport(_USER32FILE, EntryPoint = "ChangeClipboardChain", CharSet = CharSet.Auto)]
		public static extern bool ChangeClipboardChain(nint hWndRemove, nint hWndNewNext);
		#endregion

		/// <summary>
		/// lpmii is a raw pointer, so the caller must marshal the menu item structure into
		/// unmanaged memory itself, with its size field set.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetMenuItemInfo")]
		public static extern bool GetMenuItemInfo(nint hMenu, uint uItem, bool fByPosition, nint lpmii);

		[DllImport(_USER32FILE, EntryPoint = "SetMenuItemInfo")]
		public static extern bool SetMenuItemInfo(nint hMenu, uint uItem, bool fByPosition, nint lpmii);

		/// <summary>
		/// With bRevert false, the returned handle refers to a copy of the window's system menu
		/// that can be changed.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetSystemMenu")]
		public static extern nint GetSystemMenu(nint hWnd, bool bRevert);

		/// <summary>
		/// For an item that opens a submenu, the result is 0xFFFFFFFF.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetMenuItemID")]
		public static extern uint GetMenuItemID(nint hMenu, int nPos);

		[DllImport(_USER32FILE, EntryPoint= "GetMenuItemRect", CharSet = CharSet.Auto)]
		public static extern bool GetMenuItemRect(nint hWnd,nint hMenu, uint Item, ref RECT rc);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern int SendMessage(nint hWnd, int msg, int wParam, int lParam);

		/// <summary>
		/// Both parameters are by reference, for messages that write two outputs back.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern uint SendMessage(nint hWnd, int msg, ref uint wParam, ref uint lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern int SendMessage(nint hWnd, int msg, int wParam, ref POINT lParam);

		/// <summary>
		/// These overloads discard the native result.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern void SendMessage(nint hWnd, int msg, int wParam, ref TBBUTTON lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern void SendMessage(nint hWnd, int msg, int wParam, ref TBBUTTONINFO lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern void SendMessage(nint hWnd, int msg, int wParam, ref HD_HITTESTINFO hti);

		[DllImport(_USER32FILE, EntryPoint = "PostMessage", CharSet = CharSet.Auto)]
		public static extern nint PostMessage(nint hWnd, int msg, int wParam, int lParam);

		/// <summary>
		/// The point is in the parent's client coordinates. uFlags can skip invisible, disabled or
		/// transparent children.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "ChildWindowFromPointEx", ExactSpelling = true, CharSet = CharSet.Auto)]
		static extern nint _ChildWindowFromPointEx(nint hwndParent, POINT pt, int uFlags);

		[DllImport(_USER32FILE, EntryPoint = "UnhookWindowsHookEx", ExactSpelling = true, CharSet = CharSet.Auto)]
		public static extern bool UnhookWindowsHookEx(nint hhook);

		/// <summary>
		/// A hook procedure passes the event on through this call so that later hooks in the chain
		/// still see it.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "CallNextHookEx", ExactSpelling = true, CharSet = CharSet.Auto)]
		public static extern nint CallNextHookEx(nint hhook, int code, nint wparam, nint lparam);

		/// <summary>
		/// nCount -1 draws up to the string's terminator. With DT_CALCRECT the rectangle is
		/// rewritten to the needed size and nothing is drawn.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "DrawText", CharSet = CharSet.Auto)]
		public static extern int DrawText(nint hdc, string lpString, int nCount, ref RECT lpRect, int uFormat);

		/// <summary>
		/// Returns the previous parent, or zero on failure.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SetParent", CharSet = CharSet.Auto)]
		public static extern nint SetParent(nint hChild, nint hParent);

		[DllImport(_USER32FILE, EntryPoint = "GetDlgItem", CharSet = CharSet.Auto)]
		public static extern nint GetDlgItem(nint hDlg, int nControlID);

		/// <summary>
		/// The client rectangle always has left and top of 0, so right and bottom give the width
		/// and height.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetClientRect", CharSet = CharSet.Auto)]
		public static extern int GetClientRect(nint hWnd, ref RECT rc);

		/// <summary>
		/// Passing 0 for rect invalidates the whole client area, and a non-zero bErase erases the
		/// background first.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "InvalidateRect", CharSet = CharSet.Auto)]
		public static extern int InvalidateRect(nint hWnd, nint rect, int bErase);
		
		[DllImport(_USER32FILE, EntryPoint = "GetClassName", CharSet = CharSet.Auto)]
		public static extern int GetClassName(nint hWnd, out STRINGBUFFER ClassName, int nMaxCount);

		/// <summary>
		/// Posts the show request to the window's own thread instead of waiting, so it also works
		/// for windows on other threads.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "ShowWindowAsync", CharSet = CharSet.Auto)]
		public static extern bool ShowWindowAsync(nint hWnd, int nCmdShow);

		[DllImport(_USER32FILE, EntryPoint = "IsIconic", CharSet = CharSet.Auto)]
		public static extern bool IsIconic(nint hWnd);

		/// <summary>
		/// Frees an icon handle created by the program.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "DestroyIcon", CharSet = CharSet.Auto, ExactSpelling = true)]
		public static extern bool DestroyIcon(nint hIcon);
		[DllImport(_USER32FILE, EntryPoint = "GetActiveWindow", ExactSpelling = true, CharSet = CharSet.Auto)]
		public static extern nint GetActiveWindow();

		/// <summary>
		/// HandleRef keeps the wrapping managed object alive until the call returns.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "GetAncestor", ExactSpelling = true, CharSet = CharSet.Auto)]
		public static extern nint GetAncestor(HandleRef hWnd, int flags);

        /// <summary>
        /// Like WindowFromPoint above, this packs X and Y into a POINT. Here the point is relative
        /// to hwndParent's client area.
        /// </summary>
        public static nint ChildWindowFromPointEx(nint hwndParent, int X, int Y, int uFlags)
        {
            POINT pt = new POINT() { x = X, y = Y };
            return _ChildWindowFromPointEx(hwndParent, pt, uFlags);
        }

        /// <summary>
        /// Only one POINT is passed by reference, so cPoints of 1 matches it. The return value
        /// packs the horizontal offset in its low word and the vertical offset in its high word.
        /// </summary>
        [DllImport(_USER32FILE, EntryPoint = "MapWindowPoints", ExactSpelling = true, CharSet = CharSet.Auto)]
		public static extern int MapWindowPoints(nint hWndFrom, nint hWndTo, ref POINT pt, int cPoints);

		/// <summary>
		/// These overloads take msg as uint, so values from the uint enums below fit after a cast,
		/// e.g. (uint)SendMessages.LVM_GETHEADER.
		/// </summary>
		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern int SendMessage(IntPtr hWnd, uint msg, int wParam, int lParam);

		[DllImport(_USER32FILE, EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern int SendMessage(IntPtr hWnd, uint msg, int wParam, ref RECT lParam);

		/// <summary>
		/// Message numbers sent to common controls.
		/// </summary>
		public enum SendMessages : uint
		{
			/// <summary>
			/// TVM_GETITEMRECT works out to 0x1100 + 4 = 0x1104.
			/// </summary>
			TV_FIRST = 0x1100,
			TVM_GETITEMRECT = TV_FIRST + 4,
			/// <summary>
			/// LVM_GETHEADER works out to 0x1000 + 31 = 0x101F. It returns the list view's header
			/// control handle.
			/// </summary>
			LVM_FIRST = 0x1000,
			LVM_GETHEADER = LVM_FIRST + 31
		}

		public enum WindowsMessages : uint
		{
			/// <summary>
			/// Controls report events to their parent through WM_NOTIFY. The scroll messages carry
			/// a ScrollBarCommands value.
			/// </summary>
			WM_NOTIFY = 0x004E,
			WM_HSCROLL = 0x0114,
			WM_VSCROLL = 0x0115
		}

		/// <summary>
		/// The wParam of WM_HSCROLL and WM_VSCROLL.
		/// </summary>
		public enum ScrollBarCommands
		{
			/// <summary>
			/// Horizontal and vertical names share numbers, so one switch can handle both scroll
			/// bars. For example SB_LINELEFT and SB_LINEUP are both 0.
			/// </summary>
			SB_LINEUP = 0,
			SB_LINELEFT = 0,
			SB_LINEDOWN = 1,
			SB_LINERIGHT = 1,
			SB_PAGEUP = 2,
			SB_PAGELEFT = 2,
			SB_PAGEDOWN = 3,
			SB_PAGERIGHT = 3,
			/// <summary>
			/// For these two codes the high word of wParam holds the thumb position.
			/// </summary>
			SB_THUMBPOSITION = 4,
			SB_THUMBTRACK = 5,
			SB_TOP = 6,
			SB_LEFT = 6,
			SB_BOTTOM = 7,
			SB_RIGHT = 7,
			SB_ENDSCROLL = 8
		}
	}
}
