/*
 * Declares gdi32.dll functions for memory device contexts and GDI objects; each maps straight to
 * the Win32 function of the same name.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// Thin P/Invoke declarations for gdi32.dll.
	/// </summary>
	public class Gdi32
	{
		protected const string _GDI32FILE = "gdi32.dll";

		/// <summary>
		/// A DC made here is freed with DeleteDC. SelectObject returns the object it replaces,
		/// which is put back before DeleteObject.
		/// </summary>
		[DllImport(_GDI32FILE, EntryPoint = "CreateCompatibleDC")]
		public static extern IntPtr CreateCompatibleDC(IntPtr hDC);

		[DllImport(_GDI32FILE, EntryPoint = "SelectObject")]
		public static extern IntPtr SelectObject(IntPtr hDC, IntPtr hObject);

		[DllImport(_GDI32FILE, EntryPoint = "DeleteObject")]
		public static extern bool DeleteObject(IntPtr hObject);

		[DllImport(_GDI32FILE, EntryPoint = "DeleteDC")]
		public static extern bool DeleteDC(IntPtr hDC);
	}
}
