using System;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// This is a simple container for the parameters needed for borrowing.
    /// It exists only to ensure the parameters' consistency.  It contains
    /// two values, the borrow duration, and the expiration DateTime.  The
    /// latter is derived from the duration.
    /// </summary>
    public class BorrowParameters
    {
        TimeSpan duration;
        DateTime expiration;

        /// <summary>
        /// Creates a BorrowParameters using the specified time span.  The
        /// calculation of the expiry time needs the notion of the local current
        /// time, which is not available in a more specialized assembly, so
        /// this ctor is internal and the other ctor for this class is public.
        /// </summary>
        internal BorrowParameters(TimeSpan duration, DateTime localNow)
        {
            this.duration = duration;

            // Expiry is plain local wall-clock arithmetic and is then shifted by an hour when the
            // borrow period crosses a daylight-saving boundary.
            DateTime candidateExpiry = localNow + duration;


            // A period that starts in standard time and ends in daylight time gets one hour added;
            // the opposite crossing gets one hour taken away.
            if (candidateExpiry.IsDaylightSavingTime() != localNow.IsDaylightSavingTime())
            {
                if (candidateExpiry.IsDaylightSavingTime())
                    candidateExpiry = candidateExpiry.AddHours(1);
                else
                    candidateExpiry = candidateExpiry.AddHours(-1);
            }

            this.expiration = candidateExpiry;
        }

        /// <summary>
        /// Creates a BorrowParameters using the specified time span.  The
        /// expiration is calculated from the local time on this computer.
        /// </summary>
        public BorrowParameters(TimeSpan duration) : this(duration, DateTime.Now)
        {
        }

        public TimeSpan Duration { get { return duration; } }
        public DateTime Expiration { get { return expiration; } }
    }
}
