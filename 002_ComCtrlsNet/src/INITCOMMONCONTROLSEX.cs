using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// A class, so InitCommonControlsEx gets a pointer to it.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public class INITCOMMONCONTROLSEX
	{
		public int dwSize = 8;
		public int dwICC;
	}
}
