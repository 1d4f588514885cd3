using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// A fixed 250-character text buffer that the grid and list view private messages fill.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
	public struct STRINGBUFFER250
	{
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 250)]
		public string SzText;
	}
}
