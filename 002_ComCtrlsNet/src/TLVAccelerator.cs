/*
 * Declares two native entry points in a separate DLL: one takes a window handle and returns an
 * int, and one takes no arguments and returns nothing.
 */
using System;
using System.Runtime.InteropServices;

namespace ComCtrlsNet 
{

	public class TLVAccelerator 
	{
		protected const string _CDCCNETACCFILE = "cdccnetacc.dll";

		[DllImport(_CDCCNETACCFILE, EntryPoint = "_InitTLVAccelerator@4")]
		public static extern int InitTLVAccelerator(IntPtr hTLV);
		[DllImport(_CDCCNETACCFILE, EntryPoint = "_DisposeTLVAccelerator@0")]
		public static extern void DisposeTLVAccelerator();
	}
}
