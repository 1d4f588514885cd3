using System;

namespace TorvaZa.SolviTo.FTActivationBoostClient
{
    /// <summary>
    /// The helper service ran a FLEXnet borrow or return that failed with a FLEXnet status.
    /// </summary>
    public class BoostServiceFlexException : BoostServiceException
    {
        private int status;

        public BoostServiceFlexException(int status, string message)
            : base("error_flex", message)
        {
            this.status = status;
        }

        public int Status { get { return status; } }
    }
}
