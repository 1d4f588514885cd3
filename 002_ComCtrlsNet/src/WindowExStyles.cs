/*
 * Extended window style bits in a uint, marked Flags so that several can be OR'ed into one value.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[Flags]
	public enum WindowExStyles : uint
	{
		WS_EX_DLGMODALFRAME = 0x00000001,
		WS_EX_TOPMOST = 0x00000008,
		WS_EX_TRANSPARENT = 0x00000020,
		WS_EX_TOOLWINDOW = 0x00000080,
		WS_EX_CLIENTEDGE = 0x00000200,
		WS_EX_LAYERED = 0x00080000,
		/// <summary>
		/// Keeps a window from becoming active when it is clicked.
		/// </summary>
		WS_EX_NOACTIVATE = 0x08000000
	}
}
