using System;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
    /// <summary>
    /// Signature of the folder-browse callback stored in BrowseInfo.callback.
    /// </summary>
    public delegate int BrowseCallBackProc(IntPtr hwnd, int msg, IntPtr lp, IntPtr wp);
    

    [Flags]
    public enum BrowseFlags
    {
        // http://msdn.microsoft.com/library/default.asp?url=/library/en-us/winui/winui/shellcc/platform/commctls/browsefolders/bifuncsandstructs.asp
        ReturnOnlyFSDirs=0x000000001,  // For finding a folder to start document searching
        DontGoBelowDomain=0x000000002,  // For starting the Find Computer
        ShowStatusText=0x000000004,
        ReturnFSancestors=0x000000008,
        EditBox=0x000000010,
        Validate=0x000000020,      // insist on valid result (or CANCEL) 
        NewDialogStyle=0x000000040,	  // Use the new dialog layout with the ability to resize
        BrowseIncludeURLs=0x000000080,
        AddUsageHint=0x000000100,	  // Add a usage hint to the folder selection text
        NoNewFolderButton=0x000000200,    // Do not add the "New Folder" button to the dialog.  Only applicable with BIF_NEWDIALOGSTYLE.
        BrowseForComputer=0x000001000,
        BrowseForPrinter=0x000002000,
        IncludeFiles=0x000004000,
        ShowShareable   = 0x000008000
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct BrowseInfo
    {
        public IntPtr hwndOwner;
        public IntPtr pidlRoot;
        [MarshalAs(UnmanagedType.LPTStr)]   // please let it set in case of UNICODE as well
        public String displayname;
        [MarshalAs(UnmanagedType.LPTStr)]
        public String title;
        public int flags; // see BrowseFlags
        /// <summary>
        /// The delegate must be kept referenced while native code can call it; the marshaled
        /// pointer does not keep it alive.
        /// </summary>
        [MarshalAs(UnmanagedType.FunctionPtr)]
        public BrowseCallBackProc callback;
        public IntPtr lparam;
        public int image;
    }

    /// <summary>
    /// http://www.codeguru.com/cpp/w-p/combobox/tips/article.php/c1411/
    /// </summary>
    public enum ComboBoxMessages // WM_USER is 0x0400
    {
        /// <summary>
        /// Win32 returns nonzero from this message while the drop-down list is shown.
        /// </summary>
        CB_GETDROPPEDSTATE= 0x0157
    }

    public enum ComboBoxNotifications // (defString GetNotificationMessage(UINT nCode))
    {
        /// <summary>
        /// The only negative code; the others run from 1 to 10.
        /// </summary>
        CBN_ERRSPACE		=    (-1) ,
        CBN_SELCHANGE		=      1 ,
        CBN_DBLCLK			=      2 ,
        CBN_SETFOCUS		=      3 ,
        CBN_KILLFOCUS		=      4 ,
        CBN_EDITCHANGE		=      5 ,
        CBN_EDITUPDATE		=      6 ,
        CBN_DROPDOWN		=      7 ,
        CBN_CLOSEUP			=      8 ,
        CBN_SELENDOK		=      9 ,
        CBN_SELENDCANCEL	=     10 
    }

    public enum BackgroundMode : int
    {
        TRANSPARENT = 1,
        OPAQUE = 2
    }

    public struct BITMAP
    {
        public int bmType;
        public int bmWidth;
        public int bmHeight;
        public int bmWidthBytes;
        public short bmPlanes;
        public short bmBitsPixel;
        public IntPtr bmBits;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct BLENDFUNCTION
    {
        public byte BlendOp;               // Source blend operation 
        public byte BlendFlags;            // Source blend flags 
        public byte SourceConstantAlpha;   // Source blend factor 
        public byte AlphaFormat;           // Alpha format 
    }
}
