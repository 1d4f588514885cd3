/*
 * Wraps a native library's license borrow, license return and disk host-ID calls behind managed
 * methods. Borrow and Return pass their arguments straight to a P/Invoke entry point. They collect
 * the status context, three error codes and a 256-char message buffer as out values, and turn any
 * nonzero return into a CrutchException carrying all of them. DiskVSN asks the library for disk
 * host IDs, keeps the first entry as an uppercased serial number, and caches it in a static field
 * that every instance shares for the life of the process.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    // PUBLIC INTERFACE
    public class Crutch : ICrutch
    {
        /// <summary>
        /// Returns normally only when the native call returns 0; any other value is thrown as a
        /// CrutchException together with the out values and message buffer from the same call.
        /// </summary>
        public void Borrow(
            string feature,
            string version,
            string serialNumber,
            string userName,
            string dateString,
            int days,
            int hours,
            string flexPath)
        {
            // The same length is passed to the native call as the buffer's capacity in chars, so
            // the two must stay in step.
            int errorStringBufLength = 256;    // length should be 256 per FLEXlm docs
            char[] errorStrBuf = new char[errorStringBufLength];
            int statusContext = 0;
            int errInfoMajorError = 111;
            int errInfoMinorError = 0;
            int errInfoSystemError = 0;

            int hr = Crutch.FLEXlm.Borrow(
                feature,
                version,
                serialNumber,
                userName,
                dateString,
                days,
                hours,
                flexPath,
                out statusContext,
                out errInfoMajorError,
                out errInfoMinorError,
                out errInfoSystemError,
                errorStrBuf,
                errorStringBufLength);

            if (hr != 0)
            {
                // new string(char[]) copies all 256 chars, so ErrorInfoString keeps any NUL
                // characters that follow the native message in the buffer.
                throw new CrutchException(
                    hr,
                    statusContext,
                    errInfoMajorError,
                    errInfoMinorError,
                    errInfoSystemError,
                    new string(errorStrBuf)
                    );
            }
        }

        /// <summary>
        /// Follows the same pattern as Borrow, but flexPath is the second parameter here rather
        /// than the last, so callers cannot reuse Borrow's argument order.
        /// </summary>
        public void Return(
            string feature,
            string flexPath,
            string version,
            string serialNumber,
            string userName)
        {
            int errorStringBufLength = 256;    // length should be 256 per FLEXlm docs
            char[] errorStrBuf = new char[errorStringBufLength];
            int statusContext = 0;
            int errInfoMajorError = 111;
            int errInfoMinorError = 0;
            int errInfoSystemError = 0;

            int hr = Crutch.FLEXlm.Return(
                feature,
                flexPath,
                version,
                serialNumber,
                userName,
                out statusContext,
                out errInfoMajorError,
                out errInfoMinorError,
                out errInfoSystemError,
                errorStrBuf,
                errorStringBufLength);

            if (hr != 0)
            {
                throw new CrutchException(
                    hr,
                    statusContext,
                    errInfoMajorError,
                    errInfoMinorError,
                    errInfoSystemError,
                    new string(errorStrBuf)
                    );
            }
        }

        /// <summary>
        /// Shared by all instances. Once it is set, DiskVSN returns it without calling native code
        /// again. While it is null, every call retries the native lookup, so a failed attempt is
        /// not cached.
        /// </summary>
        private static string vsn = null;
        public string DiskVSN()
        {
            if (vsn != null)
            {
                return vsn;
            }

            // The capacity passed as strLength matches the StringBuilder's capacity, so the native
            // side knows how many chars it may write.
            StringBuilder diskIDs = new StringBuilder(4096); // a random value
            int hr = Crutch.FLEXlm.HostIDDisk(diskIDs, 4096);
            if (hr != 0)
            {
                return null;
            }

            // Quotes are stripped before splitting. Split((char[])null) splits on whitespace, so
            // "DISK_SERIAL_NUM=1a2b DISK_SERIAL_NUM=3c4d" gives two tokens, and only the first is
            // used.
            diskIDs.Replace("\"", "");
            string[] diskIDArray = diskIDs.ToString().Split((char[])null);
            if (diskIDArray.Length <= 0)
            {
                return null; // no vsn's for the C: drive were returned
            }
            // Uppercasing happens before the prefix is removed, so the prefix is matched whatever
            // its case; "disk_serial_num=1a2b" becomes "1A2B".
            string vsnvalue = diskIDArray[0].ToUpper();

            // trim off the prefix preceding the vsn:  "DISK_SERIAL_NUM="
            vsnvalue = vsnvalue.Replace(@"DISK_SERIAL_NUM=", "");
            if (vsnvalue.Length < 0)
            {
                return null; // vsn could not be retrieved
            }

            vsn = vsnvalue;
            return vsn;
        }

        // PRIVATE
        internal static class FLEXlm
        {
            /// <summary>
            /// CharSet.Unicode makes the string parameters marshal as UTF-16; the char[] buffer is
            /// filled by native code and read only when the call fails.
            /// </summary>
            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Unicode)]
            internal static extern int Borrow(
                string feature,
                string version,
                string serialNumber,
                string userName,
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

            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Unicode)]
            internal static extern int Return(
                string feature,
                string flexPath,
                string version,
                string serialNumber,
                string userName,
                out int statusContext,
                out int errInfoMajorError,
                out int errInfoMinorError,
                out int errInfoSystemError,
                char[] errorStringBuf,
                int errorStringBufLength);

            /// <summary>
            /// Begin yields a handle through its out parameter, and Next and End take that handle
            /// as their first argument.
            /// </summary>
            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Unicode)]
            internal static extern int GetBorrowedLicenseBegin(
                out IntPtr job);

            /// <summary>
            /// Unlike the other entry points this one uses CharSet.Ansi, so the StringBuilder is
            /// marshalled as an 8-bit character buffer that native code fills.
            /// </summary>
            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Ansi)]
            internal static extern int HostIDDisk(StringBuilder diskIDs, int strLength);

            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Unicode)]
            internal static extern int GetBorrowedLicenseNext(
                IntPtr job,
                out IntPtr borrowStat,
                char[] featureBuf,
                int featureBufLength,
                out Int64 startTime,
                out Int64 endTime);

            [DllImport("FTActivationBoostCrutch.dll",
                CharSet = CharSet.Unicode)]
            internal static extern int GetBorrowedLicenseEnd(
                IntPtr job);
        }
    }

    // PUBLIC INTERFACE
    public class CrutchException : Exception
    {
        /// <summary>
        /// Status holds the nonzero return value of the failed native call; the other fields hold
        /// that call's out values and message buffer unchanged.
        /// </summary>
        private int status;
        public int Status
        {
            get { return status; }
        }

        private int statusContext;
        public int StatusContext
        {
            get { return statusContext; }
        }

        private int errorInfoMajorError;
        public int ErrorInfoMajorError
        {
            get { return errorInfoMajorError; }
        }

        private int errorInfoMinorError;
        public int ErrorInfoMinorError
        {
            get { return errorInfoMinorError; }
        }

        private int errorInfoSystemError;
        public int ErrorInfoSystemError
        {
            get { return errorInfoSystemError; }
        }

        private string errorInfoString;
        public string ErrorInfoString
        {
            get { return errorInfoString; }
        }

        /// <summary>
        /// No message is passed to the base Exception, so Message is the framework's default text,
        /// and the details are only available through these properties.
        /// </summary>
        public CrutchException(
            int status,
            int statusContext,
            int errorInfoMajorError,
            int errorInfoMinorError,
            int errorInfoSystemError,
            string errorInfoString)
        {
            this.status = status;
            this.statusContext = statusContext;
            this.errorInfoMajorError = errorInfoMajorError;
            this.errorInfoMinorError = errorInfoMinorError;
            this.errorInfoSystemError = errorInfoSystemError;
            this.errorInfoString = errorInfoString;
        }
    }
}
