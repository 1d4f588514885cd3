using System;

namespace TorvaZa.SolviTo.FLEXAdapter
{
    /// <summary>
    /// These exceptions are thrown for hard failures.  Failures that
    /// are reported through a status code are returned to the caller,
    /// and these failures are considered "normal", in the sense that
    /// we fully expect our queries to fail occasionally.  These failures
    /// are exceptionally bad and "out of the ordinary".
    /// For example if our VendorDaemon is not running, we can't activate
    /// a license, we can't decrement an activation, etc.
    /// </summary>
    public class FLEXnetException : Exception
    {
        /// <summary>
        /// The status and error-info fields keep the failure details apart from the message text,
        /// so callers can branch on the codes. All of them are set once in the constructor and are
        /// read-only afterwards.
        /// </summary>
        private int status;
        private int statusContext;
        private int errorInfoMajorError;
        private int errorInfoMinorError;
        private int errorInfoSystemError;
        private string errorInfoString;
        public int Status { get { return status; } }
        public int StatusContext { get { return statusContext; } }
        public int ErrorInfoMajorError { get { return errorInfoMajorError; } }
        public int ErrorInfoMinorError { get { return errorInfoMinorError; } }
        public int ErrorInfoSystemError { get { return errorInfoSystemError; } }
        public string ErrorInfoString { get { return errorInfoString; } }
        /// <summary>
        /// The base Exception gets no message here, so Message stays the default text. The details
        /// are only in these properties.
        /// </summary>
        public FLEXnetException(int status, int statusContext, int errorInfoMajorError, int errorInfoMinorError, int errorInfoSystemError, string errorInfoString)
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
