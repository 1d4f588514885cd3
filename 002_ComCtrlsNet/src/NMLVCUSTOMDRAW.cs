using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// List view custom draw data: nmcd.dwItemSpec is the row, iSubItem the column.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct NMLVCUSTOMDRAW
	{
		public NMCUSTOMDRAW nmcd;
		public int clrText;
		public int clrTextBk;
		public int iSubItem;
	}
}
