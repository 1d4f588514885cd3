/*
 * Carries the helper's error code alongside the message, keeping it when wrapped or when no
 * message is given.
 */
using System;

namespace TorvaZa.SolviTo.FTActivationBoostClient
{
    /// <summary>
    /// The helper service answered with an error code (e.g. "error_security"), or could not be
    /// reached ("error_connection").
    /// </summary>
    public class BoostServiceException : Exception
    {
        /// <summary>
        /// Empty unless a code is passed in or copied from an inner BoostServiceException.
        /// </summary>
        private string errorCode = string.Empty;

        public BoostServiceException(string message)
            : base(message)
        {
        }

        public BoostServiceException(string message, Exception inner)
            : base(message, inner)
        {
            BoostServiceException boost = inner as BoostServiceException;
            if (boost != null)
            {
                // Wrapping another BoostServiceException keeps its code, so callers can still test
                // ErrorCode.
                this.errorCode = boost.errorCode;
            }
        }

        public BoostServiceException(string errorCode, string message)
            : base(string.IsNullOrEmpty(message) ? errorCode : message)
        {
            this.errorCode = errorCode;
        }

        public string ErrorCode { get { return errorCode; } }
    }
}
