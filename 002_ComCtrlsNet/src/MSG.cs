using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// Window message numbers, as the list view and its header hook handle them.
	/// </summary>
	public enum MSG
	{
		WM_SETCURSOR = 0x0020,
		WM_NOTIFY = 0x004E,
		WM_HSCROLL = 0x0114,
		WM_VSCROLL = 0x0115,
		WM_LBUTTONDOWN = 0x0201,
		WM_LBUTTONUP = 0x0202,
		WM_LBUTTONDBLCLK = 0x0203,
		OCM_NOTIFY = 0x204E,
		LVM_FIRST = 0x1000,
		LVM_GETITEMCOUNT = LVM_FIRST + 4,
		LVM_GETHEADER = LVM_FIRST + 31,
		LVM_GETITEMTEXT = LVM_FIRST + 45,
		LVM_GETSUBITEMRECT = LVM_FIRST + 56
	}
}
