/*
 * Tab control hit-test data: pt goes in, flags tell where it landed.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct TCHITTESTINFO
	{
		public POINT pt;
		public uint flags;
	}
}
