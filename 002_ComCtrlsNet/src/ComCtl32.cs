using System;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// This Class is a Wrapper for Win32-API functions of COMCTL32.DLL.
	/// Therefore should the minumum requireded system be Windows IE4, because COMCTL32.DLL is installed with this.
	/// </summary>
	public class ComCtl32
	{
		protected const string _COMCTL32FILE = "comctl32.dll";
		public const string TOOLBARCLASSNAME = "ToolbarWindow32";
		public const string REBARCLASSNAME = "ReBarWindow32";
		public const string PROGRESSBARCLASSNAME = "msctls_progress32";

		/// <summary>
		/// The returned handle must be released with ImageList_Destroy.
		/// </summary>
		[DllImport(_COMCTL32FILE)]
		public static extern IntPtr ImageList_Create(int cx, int cy, uint flags, int cInitial, int cGrow);
		[DllImport(_COMCTL32FILE)]
		public static extern bool   ImageList_Destroy(IntPtr himl);
		[DllImport(_COMCTL32FILE)]
		public static extern int    ImageList_GetImageCount(IntPtr himl);
		
		/// <summary>
		/// Registers the common control window classes, such as those named above, before windows
		/// of those classes are created.
		/// </summary>
		[DllImport(_COMCTL32FILE)]
		public static extern bool InitCommonControlsEx(INITCOMMONCONTROLSEX ComCtls);
	}
}
