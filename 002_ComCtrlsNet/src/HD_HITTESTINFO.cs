/*
 * Native header hit-test data: pt goes in, while flags and iItem tell what lies under it.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct HD_HITTESTINFO
	{
		public POINT pt;
		public int flags;
		public int iItem;
	}
}
