using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// A class, so SendMessage passes a pointer to a copy of its fields.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
	public class TOOLINFO_TOOLTIP
	{
		public int cbSize = Marshal.SizeOf(typeof(TOOLINFO_TOOLTIP));
		public int uFlags;
		public IntPtr hwnd;
		public IntPtr uId;
		public RECT rect;
		public IntPtr hinst;
		[MarshalAs(UnmanagedType.LPTStr)]
		public string lpszText;
		public IntPtr lParam;
	}
}
