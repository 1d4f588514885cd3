/*
 * Shows the Windows shell browse dialog rooted at the network location and limited to computers,
 * and returns the chosen display name. ChooseServer fills a BROWSEINFO and passes OnBrowseEvent as
 * the callback. When the dialog initializes, the callback sets its caption and clears the
 * context-help style bits. The name buffer and both item ID lists are freed in finally. A
 * cancelled dialog yields an empty string, and an exception yields null.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.View
{
    class NetworkBrowser
    {


        #region DLL Imports

        /// <summary>
        /// Sequential layout keeps the field order the shell expects. CharSet.Auto marshals the
        /// title string in the platform's character width, matching the Auto imports.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        private struct BROWSEINFO
        {
            public IntPtr hwndOwner;
            public IntPtr pidlRoot;
            public IntPtr pszDisplayName;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpszTitle;
            public uint ulFlags;
            [MarshalAs(UnmanagedType.FunctionPtr)]
            public BrowseCallbackProc lpfn;
            public int lParam;
            public int iImage;
        }

        [DllImport("shell32.dll", CharSet = CharSet.Auto)]
        static extern IntPtr SHBrowseForFolder(ref BROWSEINFO lpbi);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, IntPtr wParam, IntPtr lParam);

        [DllImport("shell32.dll", SetLastError = true)]
        static extern int SHGetSpecialFolderLocation(IntPtr hwndOwner, int nFolder, ref IntPtr ppidl);

        [DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern int SetWindowText(IntPtr hWnd, string text);

        [DllImport("user32.dll", SetLastError = true)]
        private static extern int SetWindowLong(IntPtr hWnd, int index, int value);

        [DllImport("user32.dll", SetLastError = true)]
        private static extern int GetWindowLong(IntPtr hWnd, int index);

        #endregion //DLL Imports

        #region DEFINES
        public delegate int BrowseCallbackProc(IntPtr hWnd, int msg, IntPtr lp, IntPtr wp);
        uint BIF_BROWSEFORCOMPUTER = 0x00001000;  // Browsing for Computers.
        private const int CSIDL_NETWORK = 0x12;  // Network Neighborhood
        private const int GWL_STYLE = -16;
        private const int GWL_EXSTYLE = -20;
        private const int DS_CONTEXTHELP = 0x2000;
        private const int WS_EX_CONTEXTHELP = 0x400;
        private const int WM_USER = 0x400;
        private const int BFFM_INITIALIZED = 1;
        private const int BFFM_ENABLEOK = WM_USER + 101;
        #endregion //DEFINES

        /// <summary>
        /// Only BFFM_INITIALIZED is acted on, and 0 is returned for every message. Each style is
        /// read, then written back with its help bit masked out by AND-NOT, so other bits stay as
        /// they were.
        /// </summary>
        public int OnBrowseEvent(IntPtr hWnd, int msg, IntPtr lParam, IntPtr data)
        {
            switch (msg)
            {
                case BFFM_INITIALIZED:
                    SetWindowText(hWnd, Strings.BrowseServerDialogCaption);
                    // remove the help button
                    int style = GetWindowLong(hWnd, GWL_STYLE);
                    SetWindowLong(hWnd, GWL_STYLE, style & ~DS_CONTEXTHELP);
                    int exStyle = GetWindowLong(hWnd, GWL_EXSTYLE);
                    SetWindowLong(hWnd, GWL_EXSTYLE, exStyle & ~WS_EX_CONTEXTHELP);
                    break;
                default:
                    break;
            }
            return 0;
        }

        public string ChooseServer(Form parent)
        {
            IntPtr pidlPtr = IntPtr.Zero;
            BROWSEINFO bi = new BROWSEINFO();
            // parent.Handle makes the dialog owned by the form. The same handle is passed to
            // SHGetSpecialFolderLocation.
            bi.hwndOwner = parent.Handle;
            bi.pidlRoot = IntPtr.Zero;
            // Buffer of MAX_PATH characters for the chosen name, freed in finally. It is zero-terminated
            // first so that a cancelled dialog reads back as an empty string.
            bi.pszDisplayName = Marshal.AllocHGlobal(260 * Marshal.SystemDefaultCharSize);
            Marshal.WriteInt16(bi.pszDisplayName, 0); // start with an empty string
            bi.lpszTitle = Strings.BrowseServerDialogPrompt;
            bi.ulFlags = this.BIF_BROWSEFORCOMPUTER;
            // The callback is passed as a function pointer and runs while SHBrowseForFolder is
            // open.
            bi.lpfn = new BrowseCallbackProc(OnBrowseEvent);
            bi.lParam = 0;
            bi.iImage = 0;

            IntPtr nnNetworkRootLocation = IntPtr.Zero;
            try
            {
                // The return code is ignored. If the lookup fails, the root stays IntPtr.Zero,
                // which the dialog takes as the desktop root.
                SHGetSpecialFolderLocation(parent.Handle, CSIDL_NETWORK, ref nnNetworkRootLocation);
                bi.pidlRoot = nnNetworkRootLocation;
                // show the dialog, result is pidl of typed folder 
                pidlPtr = SHBrowseForFolder(ref bi);
                // convert from the pidl to a display name
                string s = Marshal.PtrToStringAuto(bi.pszDisplayName);
                // The name is read from the display-name buffer. pidlPtr is not used for the
                // result and is only freed.
                return s;
            }
            catch (Exception ex)
            {
                // Returning null here lets callers tell a failure apart from a cancel, which
                // returns an empty string.
                Tracer.TraceCritical("NetworkBrowser.ChooseServer threw an exception: {0}", ex.Message);
                return null;
            }
            finally
            {
                // free the pidl that was allocated by the system
                if (pidlPtr != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(pidlPtr);
                // The root item ID list comes from SHGetSpecialFolderLocation and is freed with
                // FreeCoTaskMem. The name buffer is released with FreeHGlobal to match
                // AllocHGlobal.
                if (nnNetworkRootLocation != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(nnNetworkRootLocation);
                if (bi.pszDisplayName != IntPtr.Zero)
                    Marshal.FreeHGlobal(bi.pszDisplayName);
            }
        }
    }
}
