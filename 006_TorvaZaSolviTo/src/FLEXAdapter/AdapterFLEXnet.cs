/*
 * Implements IAdapter over the FLEXnet licensing library, reached in two ways: P/Invoke calls into
 * FTAAdapterFLEXnet.dll, and an ActivationBoostClient service that performs borrows, system
 * returns, file writes and service starts. A feature refresh runs on a worker thread. It opens a
 * native job, reports borrows and then licensed features as FeatureInfo objects, and batches them
 * in a shared list. That list is flushed to subscribers every 200 ms by a timer or as soon as five
 * entries accumulate, with events posted through an AsyncOperation. Host ID detection opens its
 * own job and gathers USB dongle, Ethernet and disk IDs, each source failing on its own. Native
 * status codes become exceptions in CheckFLEXError, and server control inspects running processes
 * or launches the lmreread and lmdown tools.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.ComponentModel;

using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.ExceptionManagement;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTActivationBoostClient;

namespace TorvaZa.SolviTo.FLEXAdapter
{
    /// <summary>
    /// Holds the state for one feature-list refresh at a time: the running guard, the cancel flag,
    /// the flush timer and the pending update list are all instance fields, so a second refresh on
    /// the same instance is refused rather than interleaved. Constructing an instance also tries to
    /// create the placeholder license file.
    /// </summary>
    class AdapterFLEXnet : IAdapter
    {
        #region public properties
        /// <summary>
        /// Asks the boost service for its version string; any exception, including a failed
        /// connection, is absorbed and the placeholder "?" is returned, so callers get a
        /// displayable value.
        /// </summary>
        public string FTABoostVersion
        {
            get
            {
                string version = "?";

                try
                {
                    version = this.booster.GetBoostServiceVersion();
                }
                catch
                {
                }

                return (version);
            }
        }

        /// <summary>
        /// Reports the native library version as "major.minor" or "major.minor.subminor". For
        /// example, 11, 16, 0 yields "11.16" and 11, 16, 2 yields "11.16.2". A major below 9, a
        /// negative minor, or an exception from the native call such as a missing DLL leaves "?".
        /// </summary>
        public string FLEXnetVersion
        {
            get
            {
                string version = "?";

                try
                {
                    int majorVersion = -1;
                    int minorVersion = -1;
                    int subMinorVersion = -1;

                    AdapterFLEXnet.FLEXnet.GetFLEXnetVersion(out majorVersion, out minorVersion, out subMinorVersion);

                    if ((9 <= majorVersion) && (0 <= minorVersion))
                    {
                        // A subminor of 0 or below is dropped from the display, so three parts
                        // appear only when it is at least 1.
                        if (1 <= subMinorVersion)
                        {
                            version = String.Format("{0}.{1}.{2}", majorVersion, minorVersion, subMinorVersion);
                        }
                        else
                        {
                            version = String.Format("{0}.{1}", majorVersion, minorVersion);
                        }
                    }
                }
                catch
                {
                }

                return (version);
            }
        }
        #endregion

        #region FLEX DLL Wrappers

        /// <summary>
        /// P/Invoke declarations for the adapter DLL, plus the native structures and status codes
        /// they exchange. The HostID calls and Flex_* calls marshal strings as single-byte Ansi
        /// text, the default when no CharSet is given, while Borrow and Return pass UTF-16 strings.
        /// Each StringBuilder argument is an output buffer whose capacity matches the length passed
        /// beside it.
        /// </summary>
        internal static class FLEXnet
        {
            // It is *important* to note that *SOME* of these methods originate in our own
            // FTAAdapter*.dll, which allows us to access functions that are either not at all
            // exported by FLEXnet or that export differently on different platforms.

            [DllImport("FTAAdapterFLEXnet.dll", CharSet = CharSet.Ansi)]
            internal static extern DongleError HostIDUSBDongle(IntPtr job, StringBuilder usbDongles, int strLength);

            /// <summary>
            /// Like HostIDUSBDongle, fills the caller's buffer with IDs and returns a DongleError;
            /// callers strip double quotes and split the text on whitespace, passing
            /// MAX_CONFIG_LINE as both the builder capacity and the length.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = CharSet.Ansi)]
            internal static extern DongleError HostIDEthernet(IntPtr job, StringBuilder ethernetAdapters, int strLength);

            /// <summary>
            /// Disk IDs come back the same way, but Disks treats every status other than LM_SUCCESS
            /// as a failure, with no "nothing found" status.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = CharSet.Ansi)]
            internal static extern DongleError HostIDDisk(IntPtr job, StringBuilder diskIDs, int strLength);

            /// <summary>
            /// Returns the three version parts through out parameters and has no status result, so
            /// a failure surfaces only as an exception such as DllNotFoundException or
            /// EntryPointNotFoundException.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
            internal static extern void GetFLEXnetVersion(out int majorVersion, out int minorVersion, out int subMinorVersion);

            /// <summary>
            /// Error details come back through the three errInfo out values and the caller-supplied
            /// char buffer, whose size in characters is passed as errorStringBufLength; the int
            /// result is a status code of the kind CheckFLEXError maps.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
            internal static extern int Borrow(
                string feature,
                string version,
                string serialNumber,
                string dateString,
                int days,
                int hours,
                string flexPath,
                out int statusContext,
                out int errInfoMajorError,
                out int errInfoMinorError,
                out int errInfoSystemError,
                char[] errorStringBuf,
                int errorStringBufLength);

            /// <summary>
            /// Used by ReturnAsUser with a 256-character error buffer. A result of 0 means success,
            /// and LM_NOFEATURE (-5) leads to a cleanup attempt. Note the argument order: flexPath
            /// is second here, while in Borrow it follows the date values.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
            internal static extern int Return(
                string feature,
                string flexPath,
                string version,
                string serialNumber,
                out int statusContext,
                out int errInfoMajorError,
                out int errInfoMinorError,
                out int errInfoSystemError,
                char[] errorStringBuf,
                int errorStringBufLength);

            /// <summary>
            /// Opens a native job handle through the out parameter. A nonzero result means failure,
            /// and the refresh worker also rejects a zero handle. Every successful BeginJob in this
            /// class is paired with EndJob in a finally block.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
            internal static extern int BeginJob(out IntPtr job);

            /// <summary>
            /// Releases a job obtained from BeginJob; every caller in this class ignores its
            /// result.
            /// </summary>
            [DllImport("FTAAdapterFLEXnet.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
            internal static extern int EndJob(IntPtr job);

            // Enumerates FLEX version 9 features.
            // param: Job pointer.
            // param: Enumerate Feature list (vs in-use).
            // return: Request specific pointer only valid until next call.
            [DllImport("FTAAdapterFLEXnet.dll")]
            internal static extern IntPtr Flex_GetFeatureList(IntPtr hJob, int fSearchAll);

            // Retrieves FLEX version 9 Feature information.
            // param: Job pointer.
            // param: Feature name.
            // param: Pointer to returned array of FLEXFeatureInfoEx structures.
            // param: Number of bytes in returned array of FLEXFeatureInfoEx structures.
            // returns: FLEXError code.
            [DllImport("FTAAdapterFLEXnet.dll")]
            internal static extern int Flex_GetFeatureInfoEx(IntPtr hJob, string szFeature, out IntPtr pFeatInfo, out int outLength);

            #region Internal Structures & Enumerations
            /// <summary>
            /// Status codes for the Flex_* entry points, separate from the negative LM_ codes in
            /// the outer FLEXError enum. Members after FLEX_DEMO take consecutive values, so
            /// FLEX_CHECKOUT_ERR is 2 and FLEX_NO_DISPLAYNAME is 64. Inserting or reordering
            /// members shifts every later value and breaks the cast from the native int result.
            /// </summary>
            internal enum FLEXError : int
            {
                FLEX_OK = 0,
                FLEX_DEMO = 1,
                FLEX_CHECKOUT_ERR,
                FLEX_UNSPEC_ERR,
                FLEX_NEWJOB_ERR,
                FLEX_BAD_ARG,
                FLEX_NO_JOB,
                FLEX_LOG_FAIL,
                FLEX_NO_NAME,
                FLEX_NO_LICFILE,
                FLEX_NO_SERVER,
                FLEX_MAX_USERS,
                FLEX_NO_FEATURE,
                FLEX_HOST_ERR,
                FLEX_EXPIRED,
                FLEX_SERVERLINES,
                FLEX_BADHOST,
                FLEX_CANTCONNECT,
                FLEX_NOSERVSUPP,
                FLEX_SERVBUSY,
                FLEX_OLDVER,
                FLEX_TOOMANY,
                FLEX_NO_ETHER,
                FLEX_NO_READLIC,
                FLEX_TOOEARLY,
                FLEX_CLOCKBAD,
                FLEX_FEAT_EXCLUDE,
                FLEX_FEAT_NOTINCLUDE,
                FLEX_NOSERVRESP,
                FLEX_BADCHECKSUM,
                FLEX_NONETWORK,
                FLEX_NONETOBORROW,
                FLEX_NOBORROWSUPP,
                FLEX_SERVOLDVER,
                FLEX_USER_BASED,
                FLEX_MAXLIMIT,
                FLEX_BADSYSDATE,
                FLEX_SERVER_REMOVED,
                FLEX_HOSTDOWN,
                FLEX_VENDOR_DOWN,
                FLEX_RESVFOROTHERS,
                FLEX_BORROW_TOOLONG,
                FLEX_NODONGLE,
                FLEX_SERVER_MAXED_OUT,
                FLEX_TSOK_ERR,
                FLEX_NODONGLEDRIVER,
                FLEX_BORROW_EXPIRED,
                FLEX_BADCODE,
                FLEX_REG_ERR,
                FLEX_NO_DIAG,
                FLEX_NO_EVENT,
                FLEX_ATTR_ERR,
                FLEX_NO_GOLD_MASTER,
                FLEX_NO_PERS,
                FLEX_PERS_ONLY,
                FLEX_UNPERS,
                FLEX_GRACE_EXPIRED,
                FLEX_NO_GRACE_REC,
                FLEX_GRACE_EXISTS,
                FLEX_NO_FILE,
                FLEX_FILE_ERR,
                FLEX_ENCRYPT_ERR,
                FLEX_NO_GUI,
                FLEX_GRACE_EVENT_ERR,
                FLEX_NO_DISPLAYNAME
            };

            /// <summary>
            /// Managed image of one entry in the block returned by Flex_GetFeatureInfoEx. Pack = 1
            /// removes padding and the struct uses the default Ansi character set, so each
            /// ByValTStr field takes SizeConst bytes: 31+12+12+11+65+4097+1025 = 5253 bytes of
            /// text, plus eight 4-byte ints, giving a Marshal.SizeOf of 5285. GetFeatureInfoEx
            /// divides the returned byte count by this size, so any field change has to match the
            /// native layout exactly.
            /// </summary>
            [StructLayout(LayoutKind.Sequential, Pack = 1)]
            internal struct FLEXFeatureInfo
            {
                /// <summary>
                /// Each text field below reserves its maximum length plus one byte for the
                /// terminating null character.
                /// </summary>
                private const int MAX_FEATURE_LEN = 30;
                private const int DATE_LEN = 11;
                private const int MAX_VER_LEN = 10;
                private const int MAX_SERIAL_LEN = 64;
                private const int MAX_VENDOR_INFO_LEN = 4096;
                private const int MAX_SERVER_NAME = 1024;

                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_FEATURE_LEN+1)]
                public string feature;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = DATE_LEN+1)]
                public string expiry_date;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = DATE_LEN+1)]
                public string start_date;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_VER_LEN+1)]
                public string version;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_SERIAL_LEN+1)]
                public string serial;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_VENDOR_INFO_LEN+1)]
                public string vendor_info;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_SERVER_NAME+1)]
                public string server;
                /// <summary>
                /// These counts are copied by GetFeaturesForFeatureName: num_lic becomes
                /// AvailableCount, total_in_use becomes TotalUseCount, user_cnt becomes
                /// ProcessUseCount, float_in_use becomes FloatingUseCount and borrowed becomes
                /// BorrowedUseCount. demo and dup are not carried over.
                /// </summary>
                public int num_lic;
                public int user_cnt;
                public int total_in_use;
                public int demo;
                public int float_in_use;
                public int dup;
                public int borrowed;
                /// <summary>
                /// Read into FeatureInfo.MaxBorrowHours; as the last field it sits at byte offset
                /// 5281 of each 5285-byte entry.
                /// </summary>
                public int max_borrow_hours;
            };

            /// <summary>
            /// Another Pack = 1 layout that adds a job handle and drive and server path fields.
            /// Because it holds an IntPtr, its marshalled size differs between 32-bit and 64-bit
            /// processes.
            /// </summary>
            [StructLayout(LayoutKind.Sequential, Pack = 1)]
            public struct ActivationFeatureInfo
            {
                private const int MAX_FEATURE_LEN = 30;
                private const int DATE_LEN = 11;
                private const int MAX_VER_LEN = 10;
                private const int MAX_SERIAL_LEN = 64;
                private const int MAX_NAME_LEN = 64;
                private const int MAX_DRIVE_LEN = 3;
                private const int MAX_PATH_LEN = 260;

                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_FEATURE_LEN+1)]
                public string feature;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = DATE_LEN+1)]
                public string expiry_date;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = DATE_LEN+1)]
                public string start_date;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_VER_LEN+1)]
                public string version;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_SERIAL_LEN+1)]
                public string serial;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_NAME_LEN)]
                public string product_name;
                public int num_lic;
                public int user_cnt;
                public int total_in_use;
                public int demo;
                public int float_in_use;
                public int dup;
                public int borrowed;
                public int licenseType;
                public IntPtr job;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_DRIVE_LEN+1)]
                public string drive;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_PATH_LEN+1)]
                public string server;

                /// <summary>
                /// Gives the same state as Reset, whatever the argument: string fields empty rather
                /// than null, and all counts and the job handle zero.
                /// </summary>
                public ActivationFeatureInfo(bool reset)
                {
                    feature = String.Empty;
                    expiry_date = String.Empty;
                    start_date = String.Empty;
                    version = String.Empty;
                    serial = String.Empty;
                    product_name = String.Empty;
                    drive = String.Empty;
                    server = String.Empty;
                    num_lic = user_cnt = total_in_use = demo = float_in_use = dup = borrowed = licenseType = 0;
                    job = (IntPtr.Zero);
                }

                /// <summary>
                /// Returns the instance to the constructor's state in place; since this is a
                /// struct, calling it on a copy leaves the original value unchanged.
                /// </summary>
                public void Reset()
                {
                    feature = String.Empty;
                    expiry_date = String.Empty;
                    start_date = String.Empty;
                    version = String.Empty;
                    serial = String.Empty;
                    product_name = String.Empty;
                    drive = String.Empty;
                    server = String.Empty;
                    num_lic = user_cnt = total_in_use = demo = float_in_use = dup = borrowed = licenseType = 0;
                    job = (IntPtr.Zero);

                }

                /// <summary>
                /// Copies every field from s, including the job handle, so both values then refer
                /// to the same native job; copying neither duplicates the job nor transfers any
                /// responsibility for ending it.
                /// </summary>
                public void Copy(ActivationFeatureInfo s)
                {
                    this.feature = s.feature;
                    this.expiry_date = s.expiry_date;
                    this.start_date = s.start_date;
                    this.version = s.version;
                    this.serial = s.serial;
                    this.drive = s.drive;
                    this.server = s.server;
                    this.product_name = s.product_name;
                    this.num_lic = s.num_lic;
                    this.user_cnt = s.user_cnt;
                    this.total_in_use = s.total_in_use;
                    this.demo = s.demo;
                    this.float_in_use = s.float_in_use;
                    this.dup = s.dup;
                    this.borrowed = s.borrowed;
                    this.licenseType = s.licenseType;
                    this.job = s.job;
                }
            };

            /// <summary>
            /// Statuses from the HostID calls. USBDongles treats LM_NODONGLE, and EthernetAdapters
            /// treats LM_CANTFINDETHER, as an empty result rather than an error. BufferTooSmall is
            /// LM_SUCCESS - 5000, that is -5000, well outside the range of the other codes.
            /// </summary>
            public enum DongleError : int
            {
                LM_SUCCESS = 0,
                LM_CANTFINDETHER = -29,
                LM_CANTMALLOC = -40,
                LM_NODONGLE = -110,
                LM_NODONGLEDRIVER = -112,
                BufferTooSmall = (LM_SUCCESS - 5000)
            };
            #endregion
        }

        /// <summary>
        /// Negative status codes carried by boost-service exceptions and by the native Return call,
        /// turned into exceptions by CheckFLEXError. Members are not in numeric order, so look
        /// values up by name. A new member needs its own case in CheckFLEXError; otherwise its
        /// status falls into the unknown-error branch.
        /// </summary>
        private enum FLEXError : int
        {
            None = 0,
            LM_BAD_CODE = -8,
            LM_BADHANDSHAKE = -33,
            LM_BADSYSDATE = -88,
            LM_BAD_VERSION = -77,
            LM_BORROW_ERROR = -102,
            LM_BORROW_RETURN_SERVER_ERR = -124,
            LM_BORROW_TOOLONG = -104,
            LM_BUSYNEWSERV = -23,
            LM_CANTCONNECT = -15,
            LM_CANTWRITE = -17,
            LM_HOSTDOWN = -96,
            LM_MAXLIMIT = -87,
            LM_MAXUSERS = -4,
            LM_NOFEATURE = -5,
            LM_NOSERVSUPP = -18,
            LM_NOT_THIS_HOST = -95,
            LM_OLDVER = -21,
            LM_SERVBUSY = -20,
            LM_SOCKETFAIL = -57,
            LM_USERSQUEUED = -24
        };

        #endregion

        #region Constants
        /// <summary>
        /// Capacity, in characters, of each StringBuilder handed to the HostID native calls; it is
        /// also passed as their length argument, which tells the native side how much it may fill.
        /// </summary>
        private const int MAX_CONFIG_LINE = 4096;

        /// <summary>
        /// Used as both the due time and the period of the timer that flushes queued feature
        /// updates during a refresh.
        /// </summary>
        private const int FeatureUpdateFrequency = 200;     // milliseconds
        /// <summary>
        /// QueueFeatureUpdate posts a batch as soon as it holds this many entries, so no progress
        /// event carries more than five features.
        /// </summary>
        private const int MaxFeaturesPerUpdate = 5;         // max features to queue on update (flushes immediately)
        #endregion

        #region Private Fields
        /// <summary>
        /// Backing delegates for the four public events. Each posted callback copies the field into
        /// a local before checking it for null, so a concurrent unsubscribe cannot clear it between
        /// the check and the call.
        /// </summary>
        private EventHandler<System.ComponentModel.ProgressChangedEventArgs> refreshFeaturesListBegin;
        private EventHandler<FeatureEventArgs> refreshFeatureListProgressChanged;
        private EventHandler<RefreshFeatureListCompletedEventArgs> refreshFeatureListCompleted;
        private EventHandler<System.ComponentModel.ProgressChangedEventArgs> refreshBorrowListCompleted;

        /// <summary>
        /// Set to 1 by RefreshFeatureListAsyncCancel. The worker reads it and resets it to 0 in one
        /// Interlocked.Exchange before each feature.
        /// </summary>
        private int refreshFeatureListCancelled;
        /// <summary>
        /// Set to 1 while a refresh worker runs. RefreshFeatureListAsync sets it atomically and the
        /// worker's outermost finally block clears it, so at most one refresh per instance runs at
        /// a time.
        /// </summary>
        private int refreshingFeatureList;
        /// <summary>
        /// Periodic flush timer, created for each refresh and stopped, disposed and set to null
        /// when the worker finishes its work.
        /// </summary>
        private Timer featureUpdateTimer;
        /// <summary>
        /// The operation and percentage from the most recent QueueFeatureUpdate, written under the
        /// featureUpdateList lock. The timer callback carries no arguments of its own, so its
        /// flushes post with these values.
        /// </summary>
        private AsyncOperation lastFeatureUpdateAsyncOp;
        private int lastFeatureUpdatePercentage;

        /// <summary>
        /// Client for the boost service, which carries out borrows, system returns, cleanup,
        /// shared-borrow propagation, file writes and the service start. One instance is created
        /// per adapter.
        /// </summary>
        private ActivationBoostClient booster = new ActivationBoostClient();
        /// <summary>
        /// Pending updates shared by the refresh worker and the timer thread. The list object is
        /// also the lock guarding itself and the two lastFeatureUpdate fields.
        /// </summary>
        private List<FeatureInfo> featureUpdateList = new List<FeatureInfo>();
        #endregion

        #region Private Properties
        /// <summary>
        /// Six-hex-digit address prefixes. EthernetAdapters compares each against the lowercased
        /// first six characters of every detected Ethernet address and leaves matching adapters out
        /// of the host ID list.
        /// </summary>
        private List<string> VirtualMacOUIs = new List<string>(new string[] {"000569", "000c29", "005056", "001c42", "0003ff", "000f4b", "00163e", "080027"});
        #endregion

        #region Implementation of IAdapter

        #region public methods
        /// <summary>
        /// Construction writes the placeholder license when none exists. Write failures are only
        /// traced, so an unwritable license directory does not make construction fail.
        /// </summary>
        public AdapterFLEXnet()
        {
            this.WriteDummyLicense();
        }
        
        // Writes a placeholder license for first-time server initialization if none is present.
        private void WriteDummyLicense()
        {
            // A file of this name is left untouched whatever its contents, so the placeholder is
            // written only when the name is absent.
            string filename = "ftasystem.lic";
            string pathspec = Path.Combine(PathElementLocal.Default, filename);
            if (File.Exists(pathspec))
            {
                return;         // already there 
            }
            StringBuilder content = new StringBuilder();
            content.Append( "# TorvaZa License File\r\n");
            content.Append(String.Format("# Copyright (C) 2003-{0} All Rights Reserved\r\n", DateTime.Now.Year.ToString()));
            content.Append( "\r\n");
            content.Append( "SERVER this_host ANY\r\n");
            content.Append( "USE_SERVER\r\n");
            content.Append( "VENDOR flexsvr\r\n");
            // Each trailing backslash continues the license entry onto the next text line, so
            // these four text lines form one entry for the fta.system feature.
            content.Append( "INCREMENT fta.system flexsvr 1.00 permanent 1 VENDOR_STRING=1 \\\r\n");
            content.Append( "    vendor_info=\"PRODUCT_NAME:FTA System Placeholder\" SN=1 \\\r\n");
            content.Append( "    SIGN=\"00FB D8C8 C8F8 49F2 480A E303 5567 E100 A110 03FF 3224 \\\r\n");
            content.Append( "    F038 B859 C955 5900\"\r\n");

            // Encodes the text as UTF-8. GetBytes does not emit a byte-order mark, so the file
            // starts directly with the first comment line.
            byte[] bytes = (new System.Text.UTF8Encoding(true)).GetBytes(content.ToString());
            // A direct write is tried first. If it throws, for example for lack of permission, the
            // same bytes are handed to the boost service with the same directory and file name.
            try
            {
                using (FileStream fileStream = File.Create(pathspec))
                {
                    fileStream.Write(bytes, 0, bytes.Length);
                }
            }
            catch (Exception e)
            {
                Tracer.TraceVerbose("Failure writing dummy license file: {0}", e.Message);
                try
                {
                    this.booster.WriteFile(PathElementLocal.Default, filename, bytes);
                }
                catch (Exception f)
                {
                    Tracer.TraceVerbose("Failure writing dummy license file using boost service: {0}", f.Message);
                }
            }
        }

        /// <summary>
        /// Formats a DateTime as day-month-year:hour:minute with a lowercase three-letter month;
        /// only the minute is zero-padded. For example, day 5 of March at 9:07 gives
        /// "5-mar-&lt;year&gt;:9:07".
        /// </summary>
        private string FLEXDateFromDate(DateTime dateTime)
        {
            // The filler at index 0 lets DateTime.Month, which runs from 1 to 12, index the list
            // directly.
            List<String> MONTHLIB = new List<String>(new String[] {
                "---", /* Jan starts at 1 not 0 so this MUST go here so Jan is 1 */
                "jan", "feb", "mar", "apr", "may", "jun",
                "jul", "aug", "sep", "oct", "nov", "dec",
            });

            String month = MONTHLIB[dateTime.Month];

            return String.Format("{0}-{1}-{2}:{3}:{4:00}", dateTime.Day, month, dateTime.Year, dateTime.Hour, dateTime.Minute);
        }

        /// <summary>
        /// Stores the product name for the feature in the app preferences when one is given, so
        /// later borrow listings can show it. It then hands the borrow to the boost service, with
        /// the date already in the text form built by FLEXDateFromDate.
        /// </summary>
        public void Borrow(string feature, string productName, string version, string serialNumber, DateTime dateTime, int days, int hours, string clientSearchPath)
        {
            if (!String.IsNullOrEmpty(productName))
            {
                Singleton<AppPreference>.SharedInstance.SetProductNameForFeatureName(feature, productName);
            }

            try
            {
                // A FLEX status carried by BoostServiceFlexException becomes a specific exception
                // in CheckFLEXError; a status of 0 there returns without throwing.
                this.booster.Borrow(feature, version, serialNumber, this.FLEXDateFromDate(dateTime), days, hours, clientSearchPath);
            }
            catch (BoostServiceFlexException ex)
            {
                this.CheckFLEXError(ex.Status);
            }
            catch (BoostServiceException ex)
            {
                // A lost connection to the boost service is rethrown through
                // ExceptionManager.CloneException with the borrow-timeout message.
                if ("error_connection" == ex.ErrorCode)
                {
                    throw ExceptionManager.CloneException(CoreStrings.ErrorBoostBorrowTimeout, ex);
                }
            }
        }

        /// <summary>
        /// Maps a status code to an exception carrying the matching CoreStrings message, or returns
        /// for 0. For example, -5 throws with the LM_NOFEATURE text, while -999, which has no case,
        /// throws with FLEXErrorUnknown formatted with the number. A normal return therefore always
        /// means success.
        /// </summary>
        private void CheckFLEXError(int status)
        {
            switch (status)
            {
                case (int)FLEXError.LM_BAD_VERSION:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BAD_VERSION));
                case (int)FLEXError.LM_BADHANDSHAKE:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BADHANDSHAKE));
                case (int)FLEXError.LM_BADSYSDATE:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BADSYSDATE));
                // LM_BAD_CODE maps to the string named LM_BADCODE, whose name has no underscore.
                case (int)FLEXError.LM_BAD_CODE:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BADCODE));
                case (int)FLEXError.LM_BORROW_ERROR:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BORROW_ERROR));
                case (int)FLEXError.LM_CANTCONNECT:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_CANTCONNECT));
                case (int)FLEXError.LM_CANTWRITE:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_CANTWRITE));
                case (int)FLEXError.LM_HOSTDOWN:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_HOSTDOWN));
                case (int)FLEXError.LM_MAXLIMIT:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_MAXLIMIT));
                case (int)FLEXError.LM_MAXUSERS:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_MAXUSERS));
                case (int)FLEXError.LM_NOT_THIS_HOST:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_NOT_THIS_HOST));
                case (int)FLEXError.LM_NOFEATURE:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_NOFEATURE));
                case (int)FLEXError.LM_NOSERVSUPP:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_NOSERVSUPP));
                case (int)FLEXError.LM_OLDVER:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_OLDVER));
                case (int)FLEXError.LM_BUSYNEWSERV:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BUSYNEWSERV));
                case (int)FLEXError.LM_SERVBUSY:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_SERVBUSY));
                case (int)FLEXError.LM_BORROW_TOOLONG:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BORROW_TOOLONG));
                case (int)FLEXError.LM_BORROW_RETURN_SERVER_ERR:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_BORROW_RETURN_SERVER_ERR));
                case (int)FLEXError.LM_SOCKETFAIL:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_SOCKETFAIL));
                case (int)FLEXError.LM_USERSQUEUED:
                    throw (new Exception(TorvaZa.SolviTo.FTACore.CoreStrings.LM_USERSQUEUED));
                case (int)FLEXError.None:
                    return;
                default:
                    throw (new Exception(String.Format(TorvaZa.SolviTo.FTACore.CoreStrings.FLEXErrorUnknown, status)));
            }
        }

        /// <summary>
        /// Routes the return to the user path, which calls the native Return in this process, or to
        /// the system path, which goes through the boost service.
        /// </summary>
        public void Return(string feature, string serialNumber, string version, bool returnAsUser, string clientSearchPath)
        {
            // FT database and other service code must track SYSTEM borrows separately from USER borrows.
            // This is because there may be both SYSTEM and USER borrows for the same feature on this
            // client, each of which count against the same consumable license supply.

            if (returnAsUser)
            {
                this.ReturnAsUser(feature, serialNumber, version, clientSearchPath);
            }
            else
            {
               this.ReturnAsSystem(feature, serialNumber, version, clientSearchPath);
            }
        }

        /// <summary>
        /// Error handling matches Borrow: FLEX statuses go through CheckFLEXError, and a connection
        /// failure becomes the return-timeout message.
        /// </summary>
        private void ReturnAsSystem(string feature, string serialNumber, string version, string clientSearchPath)
        {
            try
            {
                this.booster.Return(feature, serialNumber, version, clientSearchPath);
            }
            catch (BoostServiceFlexException ex)
            {
                this.CheckFLEXError(ex.Status);
            }
            catch (BoostServiceException ex)
            {
                if ("error_connection" == ex.ErrorCode)
                {
                    throw ExceptionManager.CloneException(CoreStrings.ErrorBoostReturnTimeout, ex);
                }
            }
        }

        /// <summary>
        /// Returns a borrow through the native Return in this process. A status of LM_NOFEATURE
        /// (-5) triggers ReturnCleanup on the boost service: if that succeeds, the status is reset
        /// to 0; otherwise -5 remains and is thrown at the end.
        /// </summary>
        private void ReturnAsUser(string feature, string serialNumber, string version, string clientSearchPath)
        {
            string flexPath = clientSearchPath;
            // Error-text buffer for the native call, sized in characters because the import
            // marshals text as UTF-16.
            char[] buf = new char[256];
            int bufLen = buf.Length;

            int statusContext = 0;
            int errInfoMajorError = (int)FLEXError.None;
            int errInfoMinorError = (int)FLEXError.None;
            int errInfoSystemError = (int)FLEXError.None;

            int status = FLEXnet.Return(feature, flexPath, CoreStrings.FTDReturnVersionNotApplicable, CoreStrings.FTDBorrowSerialNumberUnknown, out statusContext, out errInfoMajorError, out errInfoMinorError, out errInfoSystemError, buf, bufLen);

            if ((int)FLEXError.LM_NOFEATURE == status)
            {
                try
                {
                    this.booster.ReturnCleanup(feature);

                    // We've cleaned up successfully, pretend that's the return.
                    status = 0;
                }
                catch (Exception ex)
                {
                    ExceptionManager.SwallowException(ex);
                }
            }

            // PropagateSharedBorrow runs only after a success, including one produced by the
            // cleanup above. Its failures are swallowed so they cannot turn a completed return
            // into an error.
            if (0 == status)
            {
                try
                {
                    this.booster.PropagateSharedBorrow(feature);
                }
                catch (Exception ex)
                {
                    ExceptionManager.SwallowException(ex);
                }
            }

            // Throws for any nonzero status that remains, for example -5 when the cleanup failed;
            // returns quietly for 0.
            this.CheckFLEXError(status);
        }

        /// <summary>
        /// Duplicates are decided by FeatureInfo.Equals: the first record seen is kept, and any
        /// later one it considers equal is only traced.
        /// </summary>
        private void AddBorrowInfoIfUnique(List<FeatureInfo> borrows, FeatureInfo borrow)
        {
            if (borrows.Exists(borrow.Equals))
            {
                Tracer.TraceVerbose("{0}: duplicate borrow info, not adding to list", borrow.FeatureName);
                return;
            }
            borrows.Add(borrow);
        }

        /// <summary>
        /// Builds FeatureInfo objects from the boost service borrow list, mapping each FLEX borrow
        /// context to a BorrowContext and dropping expired entries. Any exception is traced and the
        /// entries gathered so far are returned, so callers get a possibly partial list rather than
        /// an error.
        /// </summary>
        private List<FeatureInfo> EnumerateBorrows()
        {
            List<FeatureInfo> borrows = new List<FeatureInfo>();

            try
            {
                List<FlexBorrowInfo>borrow = this.booster.EnumerateBorrows();
                foreach (FlexBorrowInfo b in borrow)
                {
                    // The first entry whose name is null, or empty once null characters are
                    // trimmed, ends the loop; later entries are not examined.
                    if (null == b.FeatureName || 0 == b.FeatureName.Trim(new char[] { '\0' }).Length)
                    {
                        break;
                    }

                    // A context other than the three listed stays Unknown, and the entry is still
                    // added.
                    BorrowContext context = BorrowContext.Unknown;
                    switch (b.Context)
                    {
                        case FlexBorrowContext.BORROWED_FEATURE_SHARED:
                            context = BorrowContext.Shared;
                            break;

                        case FlexBorrowContext.BORROWED_FEATURE_USER:
                            context = BorrowContext.User;
                            break;

                        case FlexBorrowContext.BORROWED_FEATURE_SYSTEM:
                            context = BorrowContext.System;
                            break;

                        default:
                            break;
                    }

                    FeatureInfo feature = new FeatureInfo(b.FeatureName, b.StartTime, b.EndTime, context);

                    // Borrows that have expired time stamps are filtered out.
                    if (!feature.IsExpired)
                    {
                        // The product name comes from the preference stored by Borrow when it was
                        // called with a non-empty product name.
                        feature.ProductName = Singleton<AppPreference>.SharedInstance.GetProductNameForFeatureName(feature.FeatureName);
                        this.AddBorrowInfoIfUnique(borrows, feature);
                    }
                }
            }
            catch (Exception ex)
            {
                Tracer.TraceCritical("AdapterFLEXnet.EnumerateSystemBorrows error: {0}", ex.Message);
            }
            return (borrows);
        }

        // Wraps FLEXnet's Flex_GetFeatureList, converts the returned C string pointers to CLR strings
        // and returns the strings in a CLR List.
        public List<String> GetFeatureNames(IntPtr job)
        {
            // The native result is an array of ANSI string pointers ending with a null pointer.
            // Each string is copied with PtrToStringAnsi as it is read, because the array is valid
            // only until the next call. The offset advances by the size of IntPtr: 4 bytes in a
            // 32-bit process and 8 in a 64-bit one.
            List<string> features = new List<string>();
            try
            {
                // The argument 1 requests the full feature list rather than the in-use list.
                IntPtr featureList = FLEXnet.Flex_GetFeatureList(job, 1);

                if (System.IntPtr.Zero == featureList)
                {
                    // No features.
                    return features;
                }

                String str = String.Empty;
                IntPtr strPtr = IntPtr.Zero;
                int i = 0;
                while (true)
                {
                    strPtr = Marshal.ReadIntPtr(featureList, i);
                    if (System.IntPtr.Zero == strPtr)
                    {
                        // Walked past end of list, we're done.
                        break;
                    }

                    str = Marshal.PtrToStringAnsi(strPtr);
                    features.Add(str);
                    i += Marshal.SizeOf(typeof(IntPtr));
                }
            }
            catch (Exception ex)
            {
                // A failure partway through keeps the names already read; they are returned after
                // the trace.
                Tracer.TraceCritical("AdapterFLEXnet.GetFeatureNames error: {0}", ex.Message);
            }
            return features;
        }

        /// <summary>
        /// Calls Flex_GetFeatureInfoEx, which returns one block of outLength bytes holding
        /// consecutive FLEXFeatureInfo entries, and copies each entry into the managed infos array.
        /// With 5285-byte entries, an outLength of 10570 gives two entries. The native status is
        /// returned unchanged, and infos stays empty when nothing came back.
        /// </summary>
        public AdapterFLEXnet.FLEXnet.FLEXError GetFeatureInfoEx(IntPtr pJob, string szFeature, out AdapterFLEXnet.FLEXnet.FLEXFeatureInfo[] infos)
        {
            IntPtr pClusterInfo = IntPtr.Zero;
            AdapterFLEXnet.FLEXnet.FLEXError retVal = AdapterFLEXnet.FLEXnet.FLEXError.FLEX_OK;
            IntPtr[] pIs = new IntPtr[0]; // unamanged memory pointers to infos[]
            infos = new AdapterFLEXnet.FLEXnet.FLEXFeatureInfo[0];

            int outLength = 0;

            try
            {
                pClusterInfo = IntPtr.Zero;
                retVal = (AdapterFLEXnet.FLEXnet.FLEXError)FLEXnet.Flex_GetFeatureInfoEx(pJob, szFeature, out pClusterInfo, out outLength);
                // A length that is not a whole number of entries means the managed and native
                // layouts disagree. It is only traced, and the integer division below drops the
                // trailing partial bytes.
                if (outLength % Marshal.SizeOf(typeof(AdapterFLEXnet.FLEXnet.FLEXFeatureInfo)) != 0)
                {
                    Tracer.TraceCritical("Output length not evenly divisible by the calculated size of a structure ==> internal inconsistency.\nBuffer: {0}, Struct size: {1}", outLength, Marshal.SizeOf(typeof(FLEXnet.FLEXFeatureInfo)));
                }
                int count = outLength / Marshal.SizeOf(typeof(AdapterFLEXnet.FLEXnet.FLEXFeatureInfo));
                pIs = new IntPtr[count];
                int offset = 0;
                infos = new AdapterFLEXnet.FLEXnet.FLEXFeatureInfo[count];
                for (int i = 0; i < count; ++i)
                {
                    // Addresses are computed through Int64 so the arithmetic works with both
                    // 32-bit and 64-bit pointers.
                    pIs[i] = (IntPtr)(pClusterInfo.ToInt64() + offset);
                    infos[i] = (AdapterFLEXnet.FLEXnet.FLEXFeatureInfo)Marshal.PtrToStructure((IntPtr)(pClusterInfo.ToInt64() + offset), typeof(AdapterFLEXnet.FLEXnet.FLEXFeatureInfo));
                    offset += Marshal.SizeOf(typeof(AdapterFLEXnet.FLEXnet.FLEXFeatureInfo));
                }
            }
            catch (Exception ex)
            {
                Tracer.TraceCritical("Catastrophic failure while getting feature information: {0}", ex);
                // Any failure while copying is traced and rethrown through CloneException; the
                // finally block still releases the native block first.
                throw (ExceptionManager.CloneException("Catastrophic failure while getting feature information.", ex));
            }
            finally
            {
                // All memory is allocated unmanaged, must free unmanaged.
                foreach (IntPtr p in pIs)
                {
                    // pIs holds only the entry addresses computed before any failure, and is empty
                    // if the native call threw. The whole block is then freed once; infos keeps
                    // the managed copies, which stay usable afterwards.
                    Marshal.DestroyStructure(p, typeof(AdapterFLEXnet.FLEXnet.FLEXFeatureInfo));
                }
                if (pClusterInfo != IntPtr.Zero)
                {
                    Marshal.FreeCoTaskMem(pClusterInfo);
                    pClusterInfo = IntPtr.Zero;
                }
            }

            return (retVal);
        }

        // Wraps FLEXnet's Flex_GetFeatureInfoEx which returns an array of Feature Information known to FLEXnet
        // for this featureName.
        public List<TorvaZa.SolviTo.FTACore.FeatureInfo> GetFeaturesForFeatureName(IntPtr job, String featureName)
        {
            // Any status other than FLEX_OK, including FLEX_DEMO (1), gives an empty list. Each
            // native entry becomes one FeatureInfo named with the requested featureName, its
            // product name parsed from vendor_info and its dates converted by DateFromFLEXDate.
            List<TorvaZa.SolviTo.FTACore.FeatureInfo> featureInfo = new List<TorvaZa.SolviTo.FTACore.FeatureInfo>();

            AdapterFLEXnet.FLEXnet.FLEXFeatureInfo[] flexInfo;
            AdapterFLEXnet.FLEXnet.FLEXError status = GetFeatureInfoEx(job, featureName, out flexInfo);
            if (AdapterFLEXnet.FLEXnet.FLEXError.FLEX_OK != status)
            {
                return featureInfo;
            }

            foreach (AdapterFLEXnet.FLEXnet.FLEXFeatureInfo flexbie in flexInfo)
            {
                TorvaZa.SolviTo.FTACore.FeatureInfo fbie = new TorvaZa.SolviTo.FTACore.FeatureInfo();
                fbie.FeatureName = featureName;
                // For example, a vendor_info of PRODUCT_NAME:FTA System Placeholder, as in the
                // placeholder license, yields FTA System Placeholder; without that key the product
                // name is empty.
                fbie.ProductName = this.ExtractAttributeValue(flexbie.vendor_info, "PRODUCT_NAME");

                fbie.Version = flexbie.version;
                fbie.SerialNumber = flexbie.serial;
                fbie.Server = flexbie.server;

                fbie.AvailableCount = flexbie.num_lic;
                fbie.TotalUseCount = flexbie.total_in_use;
                fbie.ProcessUseCount = flexbie.user_cnt;
                fbie.FloatingUseCount = flexbie.float_in_use;
                fbie.BorrowedUseCount = flexbie.borrowed;

                fbie.ExpiryDate = this.DateFromFLEXDate(flexbie.expiry_date);
                fbie.StartDate = this.DateFromFLEXDate(flexbie.start_date);
                fbie.MaxBorrowHours = flexbie.max_borrow_hours;

                featureInfo.Add(fbie);
            }
            return featureInfo;
        }
        #endregion

        #region private methods
        /// <summary>
        /// Splits vendorInfo on semicolons and returns the text after "NAME:" in the first piece
        /// that starts with it, comparing against the upper-cased piece. attributeName itself is
        /// not upper-cased, so it has to be passed in upper case. For "A:1;PRODUCT_NAME:X" and
        /// PRODUCT_NAME the result is "X"; no match gives an empty string.
        /// </summary>
        private String ExtractAttributeValue(String vendorInfo, String attributeName)
        {
            String[] splitValues = vendorInfo.Split(';');
            foreach (string s in splitValues)
            {
                if (s.ToUpper().StartsWith(attributeName + ":"))
                {
                    return s.Substring(attributeName.Length + 1);
                }
            }
            return String.Empty;
        }

        /// <summary>
        /// Parses day-month-year text, returning null for an absent date and 1 January 1970 for
        /// text it cannot read. An expiry such as "permanent" has no dashes and yields 1970. So
        /// does a month not written in lowercase, because FindIndex uses case-sensitive Equals, or
        /// a day or year that is not numeric.
        /// </summary>
        private DateTime? DateFromFLEXDate(String flexDate)
        {
            // If a license has no start date key then the start_date string is NULL rather than empty.
            // So we look for NULL pointer or empty string or "1-jan-00"

            if (flexDate == null)
            {
                return null;
            }
            else if (flexDate.Length == 0)
            {
                return null;
            }
            else if (flexDate.ToLower() == "1-jan-00")
            {
                return null;
            }
            else if (flexDate.ToLower() == "1-jan-0")
            {
                return null;
            }

            // Default'ish 
            DateTime dt = new DateTime(1970, 1, 1);

            try
            {
                // Expected format: 1-jan-2007

                String[] parts = flexDate.Split(new char[] { '-' });
                if (3 != parts.Length)
                {
                    return dt;
                }

                List<String> MONTHNAMES = new List<String>(new String[]
                                        {
                                                "---", // Jan starts at 1 not 0 so this MUST go here so Jan = 1.
                                                "jan", "feb", "mar", "apr", "may", "jun",
                                                "jul", "aug", "sep", "oct", "nov", "dec",
                                        });
                // FindIndex returns -1 for no match and 0 for the filler entry, and both are
                // rejected below; "jan" gives 1 and "dec" gives 12.
                int month = MONTHNAMES.FindIndex(parts[1].Equals);
                if (month < 1)
                {
                    return dt;
                }

                // Year, month and day are used as written, so "1-feb-07" gives year 7. An
                // out-of-range day or a number that fails to parse throws, and the catch below
                // substitutes 1970.
                dt = new DateTime(Convert.ToInt32(parts[2]), month, Convert.ToInt32(parts[0]));
            }
            catch
            {
                dt = new DateTime(1970, 1, 1);
            }
            return dt;
        }
        #endregion
        #endregion

        #region IAdapter Refresh Members

        #region public methods
        /// <summary>
        /// Posted once per refresh with percentage 0 on the AsyncOperation's context, ahead of any
        /// feature updates from the same refresh.
        /// </summary>
        public event EventHandler<System.ComponentModel.ProgressChangedEventArgs> RefreshFeatureListBegin
        {
            add { refreshFeaturesListBegin += value; }
            remove { refreshFeaturesListBegin -= value; }
        }

        /// <summary>
        /// Carries batches of at most five FeatureInfo objects; the percentage is the one recorded
        /// with the most recently queued entry when the batch was flushed.
        /// </summary>
        public event EventHandler<FeatureEventArgs> RefreshFeatureListProgressChanged
        {
            add { refreshFeatureListProgressChanged += value; }
            remove { refreshFeatureListProgressChanged -= value; }
        }

        /// <summary>
        /// Raised at the end of a refresh with any caught exception and the cancelled flag, but
        /// only if a begin handler was attached when the begin callback ran.
        /// </summary>
        public event EventHandler<RefreshFeatureListCompletedEventArgs> RefreshFeatureListCompleted
        {
            add { refreshFeatureListCompleted += value; }
            remove { refreshFeatureListCompleted -= value; }
        }

        /// <summary>
        /// Raised after every borrow has been queued and before licensed features are enumerated;
        /// some of those borrows may still be waiting in the batch at that moment.
        /// </summary>
        public event EventHandler<System.ComponentModel.ProgressChangedEventArgs> RefreshBorrowListCompleted
        {
            add { refreshBorrowListCompleted += value; }
            remove { refreshBorrowListCompleted -= value; }
        }

        /// <summary>
        /// Starts a refresh on a new thread and returns true, or returns false if one is already
        /// running. The AsyncOperation is created on the calling thread, so events posted through
        /// it run on that thread's synchronization context, such as a UI thread.
        /// </summary>
        public bool RefreshFeatureListAsync()
        {
            // Exchange writes 1 and returns the previous value, so only the caller that saw 0
            // proceeds; the worker resets the flag to 0 when it finishes.
            if (Interlocked.Exchange(ref refreshingFeatureList, 1) == 0)
            {
                AsyncOperation asyncOp = AsyncOperationManager.CreateOperation("RefreshFeatureList");
                Thread refreshWorker = new Thread(this.FeatureListRefreshWorker);
                refreshWorker.Name = "AdapterFLEXnet.FeatureListRefreshWorker";
                refreshWorker.Start(asyncOp);
                return true;
            }

            // Already running
            return false;
        }

        /// <summary>
        /// Only sets the flag. The worker notices it before its next licensed feature, stops the
        /// loop and reports cancelled in the completion event; borrow enumeration is not
        /// interrupted.
        /// </summary>
        public void RefreshFeatureListAsyncCancel()
        {
            Interlocked.Exchange(ref refreshFeatureListCancelled, 1);
        }
        #endregion

        #region private methods

        #region async refresh event handlers
        // Looks for newly borrowed features since the last refresh and all held features and raises event(s)
        // with the list of discovered features.
        //
        // param: state object containing an AsyncOperation event argument derived from AsyncOperation
        private void FeatureListRefreshWorker(object asyncOpInstance)
        {
            // The argument arrives as object because the thread uses a parameterized start;
            // anything other than an AsyncOperation is traced and the worker returns at once.
            AsyncOperation asyncOp = asyncOpInstance as AsyncOperation;
            if (null == asyncOp)
            {
                Tracer.TraceCritical("Object passed to AdapterFLEXnet.FeatureListRefreshWorker must derive from AsyncOperation");
                return;
            }

            bool cancelled = false;
            Exception invocationException = null;
            // beginEventCalled is set inside the posted begin callback, so it becomes true only
            // once that callback has run with a handler attached. The completion callback, posted
            // later on the same operation, reads it there.
            bool beginEventCalled = false;

            try
            {
                IntPtr job;
                // A nonzero status or a zero handle throws to the outer catch, which keeps the
                // exception for the completion event.
                int error = FLEXnet.BeginJob(out job);
                if (error != 0)
                {
                    throw new Exception("Can't start job");
                }
                if (IntPtr.Zero == job)
                {
                    throw new Exception("NULL job returned");
                }

                try
                {
                    // Post does not wait for the handler, so the begin event runs on the
                    // operation's context while this thread continues.
                    asyncOp.Post(new SendOrPostCallback(
                                     delegate(object state)
                                     {
                                        EventHandler<System.ComponentModel.ProgressChangedEventArgs> r = this.refreshFeaturesListBegin;
                                        if (r != null)
                                        {
                                            beginEventCalled = true;
                                            r(this, new System.ComponentModel.ProgressChangedEventArgs(0, state));
                                        }
                                     }), null);

                    // Start the timer to update the app on computationally expensive borrows.
                    TimerCallback timerDelegate = new TimerCallback(this.OnFeatureUpdateTimer);
                    // From here on, queued updates are also flushed every 200 ms by
                    // OnFeatureUpdateTimer on a thread-pool thread, so slow native calls still
                    // deliver partial results.
                    this.featureUpdateTimer = new Timer(timerDelegate, null, FeatureUpdateFrequency, FeatureUpdateFrequency);

                    // Borrows are reported first, each queued with percentage 0.
                    List<FeatureInfo> borrows = this.EnumerateBorrows();

                    foreach (FeatureInfo borrow in borrows)
                    {
                        this.QueueFeatureUpdate(asyncOp, 0, borrow);
                    }

                    asyncOp.Post(new SendOrPostCallback(
                                     delegate(object state)
                                     {
                                         EventHandler<System.ComponentModel.ProgressChangedEventArgs> r = this.refreshBorrowListCompleted;
                                         if (r != null)
                                         {
                                             r(this, new System.ComponentModel.ProgressChangedEventArgs(0, state));
                                         }
                                     }), null);

                    // Licensed feature names are read through the job opened above.
                    List<String> features = GetFeatureNames(job);

                    // Remove the license service technology indicator feature.
                    for (int i = 0; i < features.Count; ++i)
                    {
                        // fta.system is the feature defined by the placeholder license that
                        // WriteDummyLicense creates.
                        if (features[i] == "fta.system")
                        {
                            features.RemoveAt(i);
                        }
                    }

                    // featurePct counts features starting at 1, so the last one reports 100: with
                    // four features the updates carry 25, 50, 75 and 100.
                    int featurePct = 1;
                    foreach (String feature in features)
                    {
                        // Exchange both tests and clears the cancel request, so one cancel stops
                        // one refresh.
                        if (0 != Interlocked.Exchange(ref refreshFeatureListCancelled, 0))
                        {
                            cancelled = true;
                            break;
                        }

                        int pct = (featurePct * 100) / features.Count;
                        ++featurePct;

                        // A feature name can yield several native records, and each one is queued
                        // with the same percentage.
                        List<FeatureInfo> featureInfo = GetFeaturesForFeatureName(job, feature);
                        foreach (FeatureInfo info in featureInfo)
                        {
                            this.QueueFeatureUpdate(asyncOp, pct, info);
                        }
                    }
                }
                finally
                {
                    // Cleanup order matters: the native job is closed, then the timer is stopped
                    // and disposed so no new timer flush starts, then the remaining batch is
                    // flushed on this thread so nothing queued is lost before completion is
                    // posted.
                    if (job != IntPtr.Zero)
                    {
                        AdapterFLEXnet.FLEXnet.EndJob(job);
                    }

                    lock (this.featureUpdateTimer)
                    {
                        if (this.featureUpdateTimer != null)
                        {
                            this.featureUpdateTimer.Change(Timeout.Infinite, Timeout.Infinite);
                            this.featureUpdateTimer.Dispose();
                            this.featureUpdateTimer = null;
                        }
                    }

                    this.FlushPendingFeatureUpdates();
                }
            }
            catch (Exception ex)
            {
                // The exception is kept for the completion event rather than rethrown, because an
                // unhandled exception at the top of a thread would end the process.
                Tracer.TraceCritical("Exception in AdapterFLEXnet.FeatureListRefreshWorker: {0}", ex.Message);
                invocationException = ex;
            }
            finally
            {
                try
                {
                    RefreshFeatureListCompletedEventArgs eventArgs = new RefreshFeatureListCompletedEventArgs(invocationException, cancelled, null);

                    // eventArgs is built before posting, so the handler sees the exception and
                    // cancelled values as they stood when the work ended.
                    asyncOp.Post(new SendOrPostCallback(delegate(object state)
                                                        {
                                                            EventHandler<RefreshFeatureListCompletedEventArgs> r = this.refreshFeatureListCompleted;

                                                            if (beginEventCalled && (null != r))
                                                            {
                                                                r(this, eventArgs);
                                                            }
                                                        }), null);
                }
                catch (Exception ex)
                {
                    Tracer.TraceCritical("Exception from completion event handler in AdapterFLEXnet.FeatureListRefreshWorker: {0}", ex.Message);
                }

                // Cleared last so the next RefreshFeatureListAsync can start a worker; this
                // happens even if posting the completion failed.
                Interlocked.Exchange(ref refreshingFeatureList, 0);
            }
        }

        /// <summary>
        /// Posts one progress event carrying the given list, and does nothing for an empty list.
        /// The only caller, FlushPendingFeatureUpdates, passes a fresh copy, so the handler owns
        /// the list it receives.
        /// </summary>
        private void PostFeatureUpdate(AsyncOperation asyncOp, int percentage, List<FeatureInfo> features)
        {
            if (features.Count > 0)
            {
                FeatureEventArgs eventArgs = new FeatureEventArgs(percentage, null);
                eventArgs.Features = features;

                try
                {
                    asyncOp.Post(new SendOrPostCallback(
                                     delegate(object state)
                                     {
                                         EventHandler<FeatureEventArgs> r = this.refreshFeatureListProgressChanged;

                                         if (null != r)
                                         {
                                             r(this, eventArgs);
                                         }
                                     }), null);
                }
                catch (Exception ex)
                {
                    Tracer.TraceCritical("Exception from update event handler in AdapterFLEXnet.FeatureListRefreshWorker: {0}", ex.Message);
                }
            }
        }

        /// <summary>
        /// Adds one feature to the shared batch and records the operation and percentage for later
        /// flushes. When the batch reaches five, it is flushed while the lock is still held;
        /// Monitor locks are reentrant, so the nested lock in FlushPendingFeatureUpdates succeeds
        /// on the same thread.
        /// </summary>
        private void QueueFeatureUpdate(AsyncOperation asyncOp, int percentage, FeatureInfo feature)
        {
            lock (this.featureUpdateList)
            {
                // Put the last received async operation aside so if we're invoked by the recurring timer later
                // we'll be able to post correctly.
                this.lastFeatureUpdateAsyncOp = asyncOp;
                this.lastFeatureUpdatePercentage = percentage;

                // Add the info to the list.
                this.featureUpdateList.Add(feature);

                // If we've got a batch that's big enough, flush it now.
                if (this.featureUpdateList.Count >= MaxFeaturesPerUpdate)
                {
                    this.FlushPendingFeatureUpdates();
                }
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread, possibly at the same moment as QueueFeatureUpdate on the
        /// worker, which is why the batch is guarded by a lock.
        /// </summary>
        private void OnFeatureUpdateTimer(object stateInfo)
        {
            this.FlushPendingFeatureUpdates();
        }

        /// <summary>
        /// Copies the pending entries into a new list and clears the shared one under the lock,
        /// then posts the copy. No entry is posted twice, and an empty batch posts nothing.
        /// </summary>
        private void FlushPendingFeatureUpdates()
        {
            List<FeatureInfo> queuedUpdates = null;

            lock (this.featureUpdateList)
            {
                if (this.featureUpdateList.Count > 0)
                {
                    queuedUpdates = new List<FeatureInfo>(this.featureUpdateList);
                    this.featureUpdateList.Clear();
                }
            }

            if (null != queuedUpdates)
            {
                this.PostFeatureUpdate(this.lastFeatureUpdateAsyncOp, this.lastFeatureUpdatePercentage, queuedUpdates);
            }
        }
        #endregion
        #endregion
        #endregion

        #region HostID Detection Code

        /// <summary>
        /// Opens one native job for all three detectors and closes it in finally. Each detector
        /// swallows its own failures and returns what it found, so one failing source does not hide
        /// the others. The list holds dongles first, then Ethernet addresses, then disks.
        /// </summary>
        public HostIDList GetHostIDs()
        {
            IntPtr job;
            int status = FLEXnet.BeginJob(out job);
            if (status != 0)
            {
                throw new Exception("Can't start job");
            }

            HostIDList hid = new HostIDList();
            try
            {
                hid.AddRange(this.DetectUSBDongleHostIDs(job));
                hid.AddRange(this.DetectEthernetHostIDs(job));
                hid.AddRange(this.DetectDiskHostIDs(job));
            }
            finally
            {
                FLEXnet.EndJob(job);
            }

            return hid;
        }

        /// <summary>
        /// Splits the native output into dongle IDs after removing double quotes. LM_NODONGLE gives
        /// an empty array; any other non-success status throws, and DetectUSBDongleHostIDs swallows
        /// that exception.
        /// </summary>
        private String[] USBDongles(IntPtr job)
        {
            StringBuilder usbDongles = new StringBuilder(MAX_CONFIG_LINE);
            FLEXnet.DongleError status = FLEXnet.HostIDUSBDongle(job, usbDongles, MAX_CONFIG_LINE);
            if (status != FLEXnet.DongleError.LM_SUCCESS &&
                status != FLEXnet.DongleError.LM_NODONGLE)
            {
                throw new Exception("Status " + status.ToString());
            }

            // LM_NODONGLE is returned as an error status, yet it is successful in the sense it's not 
            // an error; it just means no usb dongle was detected.  We just have to be careful
            // not to interpret the error message buffer in this case.
            if (status != FLEXnet.DongleError.LM_NODONGLE)
            {
                usbDongles = usbDongles.Replace("\"", "");
                // Split with a null separator splits on whitespace, so a buffer holding two quoted
                // IDs separated by a space gives those two IDs without their quotes.
                return usbDongles.ToString().Split(null);
            }
            else
            {
                return new String[0];
            }
        }

        /// <summary>
        /// Returns the Ethernet addresses reported by the native call, leaving out tokens shorter
        /// than six characters and those whose first six characters match VirtualMacOUIs.
        /// LM_CANTFINDETHER, or a single token made only of zeros, means no adapter and gives an
        /// empty result.
        /// </summary>
        private IEnumerable<String> EthernetAdapters(IntPtr job)
        {
            StringBuilder ethernetAdapters = new StringBuilder(AdapterFLEXnet.MAX_CONFIG_LINE);
            FLEXnet.DongleError status = FLEXnet.HostIDEthernet(job, ethernetAdapters, AdapterFLEXnet.MAX_CONFIG_LINE);
            if (status != FLEXnet.DongleError.LM_SUCCESS && status != FLEXnet.DongleError.LM_CANTFINDETHER)
            {
                throw new Exception("Status " + status.ToString());
            }

            // LM_CANTFINDETHER is returned as an error status, yet it is successful in the sense it's not
            // an error; it just means no ethernet adapter was detected.  We just have to be careful
            // not to interpret the error message buffer in this case.
            if (status != FLEXnet.DongleError.LM_CANTFINDETHER)
            {
                ethernetAdapters = ethernetAdapters.Replace("\"", "");
                string[] ethernetQuotedTokens = ethernetAdapters.ToString().Split(null);

                if (1 == ethernetQuotedTokens.Length)
                {
                    // Check for FLEXnet returning an all-zero address as the only token in the returned string.
                    String detectedMac = ethernetQuotedTokens[0];
                    // Removing every "0" leaves nothing for an all-zero token such as twelve
                    // zeros, and for an empty buffer, whose split yields one empty token; both
                    // count as no adapter.
                    if (0 == detectedMac.Replace("0", "").Length)
                    {
                        // Consider this exactly the same as a LM_CANTFINDETHER case since it means about the same thing.
                        return new String[0];
                    }
                }

                // Otherwise the tokens we've received should be valid MAC addresses.
                // We now filter out known VM adapters, and return the true adapters that we believe are present.

                List<string> detectedMacs = new List<string>();
                foreach (string detectedMacInstance in ethernetQuotedTokens)
                {
                    if (detectedMacInstance.Length >= 6)
                    {
                        // We use a pattern match on the detected Ethernet device OUIs to determine whether we think
                        // this is a virtual MAC adapter.  If not, we return it as an active host id.
                        String detectedMacOUI = detectedMacInstance.ToLower().Substring(0, 6);
                        if (!this.VirtualMacOUIs.Contains(detectedMacOUI))
                        {
                            detectedMacs.Add(detectedMacInstance);
                        }
                    }
                }

                return detectedMacs;
            }
            else
            {
                return new String[0];
            }
        }

        private String[] Disks(IntPtr job)
        {
            // Disks are primarily done for legacy support
            // more modern host ids are being supported with the other hostid types.
            StringBuilder diskIDs = new StringBuilder(MAX_CONFIG_LINE);
            FLEXnet.DongleError status = FLEXnet.HostIDDisk(job, diskIDs, MAX_CONFIG_LINE);
            // Any status other than success throws, including the "nothing found" kind that the
            // other two detectors accept as empty.
            if (status != FLEXnet.DongleError.LM_SUCCESS)
            {
                throw new Exception("Status " + status.ToString());
            }
            diskIDs = diskIDs.Replace("\"", "");
            return diskIDs.ToString().Split(null);
        }

        /// <summary>
        /// Every dongle ID gets the same description and type; an exception from USBDongles leaves
        /// the list empty.
        /// </summary>
        private HostIDList DetectUSBDongleHostIDs(IntPtr job)
        {
            HostIDList hosts = new HostIDList();
            try
            {
                String[] dongleIDs = this.USBDongles(job);
                foreach (String id in dongleIDs)
                {
                    hosts.Add(new HostIDInfo(id, CoreStrings.HostIDUSBDongleLongDescr, HostIDType.USBDongle, true));
                }
            }
            catch (Exception e)
            {
                ExceptionManager.SwallowException(e);
            }
            return hosts;
        }

        /// <summary>
        /// Looks up each address in the Win32 adapter list by comparing its lowercased form with
        /// adapter.address. The matching adapter's description is used when found, and the generic
        /// Ethernet description otherwise. The adapter list is read once, and an exception ends
        /// detection, returning the hosts added so far.
        /// </summary>
        private HostIDList DetectEthernetHostIDs(IntPtr job)
        {
            HostIDList hosts = new HostIDList();
            try
            {
                IEnumerable<String> macAddresses = this.EthernetAdapters(job);

                Win32Util.SimpleAdapterInfo[] adapterInfo = Win32Util.GetSimpleAdapterInfo();

                foreach (String id in macAddresses)
                {
                    String description = CoreStrings.HostIDEthernetLongDescr;

                    foreach (TorvaZa.SolviTo.FTACore.Win32Util.SimpleAdapterInfo adapter in adapterInfo)
                    {
                        if (id.ToLower().CompareTo(adapter.address) == 0)
                        {
                            description = adapter.description;
                            break;
                        }
                    }
                    hosts.Add(new HostIDInfo(id, description, HostIDType.Ethernet, true));
                }
            }
            catch (Exception e)
            {
                ExceptionManager.SwallowException(e);
            }
            return hosts;
        }

        private HostIDList DetectDiskHostIDs(IntPtr job)
        {
            HostIDList hosts = new HostIDList();
            // diskIDs starts as an empty array so it has a value even if Disks throws; the hosts
            // added before any failure are returned.
            String[] diskIDs = new String[0];
            try
            {
                diskIDs = this.Disks(job);

                // Disks are primarily done for legacy support
                // more modern host ids are being supported with the other hostid types.
                foreach (String id in diskIDs)
                {
                    hosts.Add(new HostIDInfo(id, CoreStrings.HostIDThisDiskLongDescr, HostIDType.DiskVSN, true));
                }
            }
            catch (Exception e)
            {
                ExceptionManager.SwallowException(e);
            }
            return hosts;
        }
        #endregion

        #region Create Manual Activation
        /// <summary>
        /// Returns a FLEX-specific manual activation object for the caller to fill in and pass to
        /// WriteActivationFile.
        /// </summary>
        public ManualActivationInfo CreateManualActivationInfo()
        {
            return new FLEXManualActivationInfo();
        }

        /// <summary>
        /// Writes the activation text as ASCII into the local license directory, returning null on
        /// success or a formatted error message on failure. A direct write is tried first. If it
        /// throws, the boost service writes the same bytes, and its error code selects the message.
        /// </summary>
        public string WriteActivationFile(ManualActivationInfo info)
        {
            String pathToLicense = Path.Combine(PathElementLocal.Default, info.FileName);

            try
            {
                // ASCII encoding turns any character outside the ASCII range into a question mark.
                File.WriteAllText(pathToLicense, info.ActivationText, (Encoding.ASCII));
                return null;
            }
            catch (Exception ex)
            {
                Tracer.TraceVerbose("First attempt writing activation file failed: {0}", ex.Message);
                try
                {
                    this.booster.WriteFile(PathElementLocal.Default, info.FileName, Encoding.ASCII.GetBytes(info.ActivationText));
                    return null;
                }
                catch (BoostServiceException bsex)
                {
                    // Can't use the name ex in both catch blocks
                    Tracer.TraceVerbose("Second attempt writing activation file failed: {0}", bsex.Message);
                    switch (bsex.ErrorCode)
                    {
                        case "error_invalid_path":
                            return String.Format(CoreStrings.ErrorLicWriteInvalidPath, PathElementLocal.Default);

                        case "error_security":
                            return String.Format(CoreStrings.ErrorLicWriteSecurity, PathElementLocal.Default);

                        case "error_cant_create_path":
                            return String.Format(CoreStrings.ErrorLicWriteCantCreatePath, PathElementLocal.Default);

                        case "error_cant_write_file":
                            return String.Format(CoreStrings.ErrorLicWriteCantWrite, pathToLicense);

                        case "error_connection":
                            // For a connection failure, the message carries the text of the first,
                            // direct-write exception rather than the boost service one.
                            return String.Format(CoreStrings.ErrorLicWriteNoBoost, pathToLicense, ex.Message);

                        default:
                            return String.Format(CoreStrings.ErrorLicWriteUnknown, pathToLicense, bsex.Message);
                    }
                }
                catch (Exception exFLEXnet)
                {
                    // Any exception from the boost call other than BoostServiceException gives the
                    // unknown-error message with that exception's text.
                    Tracer.TraceVerbose("Second attempt writing activation file failed: {0}", exFLEXnet.Message);
                    return String.Format(CoreStrings.ErrorLicWriteUnknown, pathToLicense, exFLEXnet.Message);
                }
            }
        }
        #endregion

        #region Server Control

        /// <summary>
        /// Reports Running only when both a flexsvr and an lmgrd process exist, matched by process
        /// name without regard to case; otherwise Stopped. The scan stops once both are found, and
        /// a failure listing processes gives Unknown.
        /// </summary>
        public ServerStatus GetServerStatus()
        {
            bool fFoundFlexSvr = false;
            bool fFoundFlexLm  = false;

            try
            {
                Process[] all = System.Diagnostics.Process.GetProcesses();

                foreach (Process p in all)
                {
                    if (0 == String.Compare("flexsvr", p.ProcessName, true))
                    {
                        fFoundFlexSvr = true;
                    }

                    if (0 == String.Compare("lmgrd", p.ProcessName, true))
                    {
                        fFoundFlexLm = true;
                    }

                    if (fFoundFlexSvr && fFoundFlexLm)
                    {
                        break;
                    }
                }

                return (fFoundFlexSvr && fFoundFlexLm) ? ServerStatus.Running : ServerStatus.Stopped;
            }
            catch (Exception ex)
            {
                ExceptionManager.SwallowException(ex);
                return ServerStatus.Unknown;
            }
        }

        /// <summary>
        /// Asks the boost service to start the license service and, on success, launches a reread
        /// five seconds later on another thread. If the boost service throws, a reread is launched
        /// at once and false is returned. A NullReferenceException also gives false, while other
        /// exceptions propagate.
        /// </summary>
        public bool ServerStartAsync()
        {
            bool fSuccess = true;

            try
            {
                this.booster.StartFlexService();

                // Tell flexsvr.exe to re-read bootstrapped data.
                DelayedReread();
            }
            catch (BoostServiceException ex)
            {
                ExceptionManager.SwallowException(ex);

                // Still try to re-read the license in case it's valid and waiting to be read.
                fSuccess = false;
                FlexReread();
            }
            catch (NullReferenceException ex)
            {
                ExceptionManager.SwallowException(ex);
                fSuccess = false;
            }

            return fSuccess;
        }

        /// <summary>
        /// The new thread is a foreground thread by default, so the process stays alive until the
        /// five-second wait and the reread launch are done.
        /// </summary>
        private void DelayedReread()
        {
            Thread t = new Thread(new ThreadStart(DelayedRereadWorker));
            t.Start();
        }

        private void DelayedRereadWorker()
        {
            Thread.Sleep(5000);
            FlexReread();
        }

        /// <summary>
        /// Returns whether lmdown could be launched, not whether the server actually stopped.
        /// </summary>
        public bool ServerStopAsync()
        {
            return (FlexDown());
        }

        /// <summary>
        /// A server reported as Stopped or Unknown is started; a running one gets an lmreread
        /// launch.
        /// </summary>
        public bool ServerRefreshAsync()
        {
            return (this.GetServerStatus() != ServerStatus.Running) ? ServerStartAsync() : FlexReread();
        }

        /// <summary>
        /// Launches lmreread for the flexsvr vendor without a window and without waiting for it to
        /// exit, so true means only that the process started. Close in finally releases the Process
        /// object whether or not Start succeeded.
        /// </summary>
        private bool FlexReread()
        {
            Process p = new Process();
            bool fSuccess = true;

            try
            {
                // The tool path comes from Model.GetFullFilePath; if the file is missing, Start
                // throws and the method returns false.
                string fullpath = TorvaZa.SolviTo.FTACore.Model.GetFullFilePath("lmreread.exe");
                p.StartInfo.Arguments = "-vendor flexsvr";
                p.StartInfo.FileName = fullpath;
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                p.Start();
            }
            catch (Exception ex)
            {
                ExceptionManager.SwallowException(ex);
                fSuccess = false;
            }
            finally
            {
                p.Close();
            }

            return (fSuccess);
        }

        /// <summary>
        /// Same pattern as FlexReread, launching lmdown with "-force -vendor flexsvr -q" and
        /// returning true once the process has started.
        /// </summary>
        private bool FlexDown()
        {
            Process p = new Process();
            bool fSuccess = true;

            try
            {
                string fullpath = TorvaZa.SolviTo.FTACore.Model.GetFullFilePath("lmdown.exe");
                p.StartInfo.Arguments = "-force -vendor flexsvr -q";
                p.StartInfo.FileName = fullpath;
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                p.Start();
            }
            catch (Exception ex)
            {
                ExceptionManager.SwallowException(ex);
                fSuccess = false;
            }
            finally
            {
                p.Close();
            }

            return (fSuccess);
        }

        #endregion
    }
}
