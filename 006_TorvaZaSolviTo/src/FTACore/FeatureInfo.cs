/*
 * Describes one license feature, either as a served or local entry or as a borrowed entry. Which
 * kind it is gets fixed by the constructor through isBorrowed. Equals and GetHashCode compare a
 * different set of fields for each kind. Coalesce and CoalesceForBorrow merge two matching entries
 * into a new one whose counts are the sums of both. Derived properties classify an entry as
 * node-locked, remote, expired or borrowable. ComesBefore supplies the ordering used by
 * ICustomSort. Every constructor passes its caller's assembly to Model.VerifyCaller.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Net;
using System.Reflection;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTACore
{
    public class FeatureInfo : ICustomSort<FeatureInfo, FeatureInfo.SortOrder>
    {
        #region non borrowed
        private string featureName = string.Empty;
        private string productName = string.Empty;
        private DateTime? expiryDate = null;
        private DateTime? startDate = null;
        private string version = string.Empty;
        private string serialNumber = string.Empty;
        private string server = string.Empty;
        private int availableCount;
        private int totalUseCount;
        private int processUseCount;
        private int floatingUseCount;
        private int borrowedUseCount;
        private int maxBorrowHours;
        /// <summary>
        /// Lazily filled by IsServedRemotely and then kept for the object's life; the Server setter
        /// does not clear it.
        /// </summary>
        private bool? isServedRemotely = null;
        #endregion

        #region borrowed
        /// <summary>
        /// These are set only by the borrowed-entry constructors; the parameterless constructor
        /// leaves isBorrowed false and the times null.
        /// </summary>
        private bool isBorrowed;
        private DateTime? borrowStartTime = null;
        private DateTime? borrowEndTime = null;
        private BorrowContext borrowContext;
        #endregion

        /// <summary>
        /// Feature names match case-insensitively, but versions must match exactly. Version goes
        /// through the property, so a borrowed entry compares using the BorrowVersionUnknown text.
        /// </summary>
        public bool EqualForBorrow(FeatureInfo other)
        {
            if (this.FeatureName.ToLower() != other.FeatureName.ToLower()) return false;
            if (this.Version != other.Version) return false;
            return true;
        }

        // Concurrent features shall coalesce with borrowed features of matching name and version
        public FeatureInfo CoalesceForBorrow(FeatureInfo other)
        {
            // Only other has to be borrowable; this entry may have no seats or borrow hours of its
            // own.
            if (!other.IsBorrowable) return null;
            if (!this.EqualForBorrow(other)) return null;

            // thatIFeature is set only when exactly one side has seats; it then supplies the
            // expiry date and borrow-hours limit. If both sides or neither have seats, the fields
            // are merged instead.
            FeatureInfo thatIFeature = null;
            bool otherHasSeats = other.IsBorrowable && other.AvailableCount > 0;
            bool thisHasSeats = this.IsBorrowable && this.AvailableCount > 0;
            
            if (otherHasSeats && !thisHasSeats) thatIFeature = other;
            if (thisHasSeats && !otherHasSeats) thatIFeature = this;

            FeatureInfo result = new FeatureInfo();

            result.featureName = this.featureName;
            result.version = this.version;
            result.productName = this.productName;

            result.StartDate = null;

            if (thatIFeature != null)
            {
                result.ExpiryDate = thatIFeature.ExpiryDate;
                result.MaxBorrowHours = thatIFeature.MaxBorrowHours;
            }
            else
            {
                // The later expiry is kept only when both entries have one; if either lacks an
                // expiry, the merged entry has none.
                if (this.ExpiryDate != null && other.ExpiryDate != null)
                {
                    if (this.ExpiryDate > other.ExpiryDate)
                        result.ExpiryDate = ExpiryDate;
                    else
                        result.ExpiryDate = other.ExpiryDate;
                }
                else
                {
                    result.ExpiryDate = null;
                }

                // The merged entry allows the larger of the two borrow-hour limits, for example
                // max(24, 72) = 72.
                result.MaxBorrowHours = Math.Max(this.MaxBorrowHours, other.MaxBorrowHours);
            }

            // Differing serial numbers can't be shown as one, so the merged entry carries the
            // not-applicable text.
            if (this.serialNumber == other.serialNumber)
                result.serialNumber = this.serialNumber;
            else
                result.serialNumber = CoreStrings.BorrowSerialNumberNotApplicable;

            result.server = this.server;
            // Every count is summed, for example 4 available plus 6 available gives 10. The server
            // is taken from this entry alone.
            result.availableCount = this.availableCount + other.availableCount;
            result.totalUseCount = this.totalUseCount + other.totalUseCount;
            result.processUseCount = this.processUseCount + other.processUseCount;
            result.floatingUseCount = this.floatingUseCount + other.floatingUseCount;
            result.borrowedUseCount = this.borrowedUseCount + other.borrowedUseCount;
            return result;
        }

        // Concurrent features shall coalesce with other matching, non-borrowed features
        public FeatureInfo Coalesce(FeatureInfo other)
        {
            // Merges only entries that Equals treats as the same, so all identity fields already
            // agree and are copied from this entry. The initializer runs the parameterless
            // constructor, so the result is always a non-borrowed entry with no borrow times, even
            // when both inputs were borrowed.
            if (!this.Equals(other)) return null;
            return new FeatureInfo()
            {
                featureName = this.featureName,
                productName = this.productName,
                expiryDate = this.expiryDate,
                startDate = this.startDate,
                version = this.version,
                serialNumber = this.serialNumber,
                server = this.server,
                maxBorrowHours = this.maxBorrowHours,
                availableCount = this.availableCount + other.availableCount,
                totalUseCount = this.totalUseCount + other.totalUseCount,
                processUseCount = this.processUseCount + other.processUseCount,
                floatingUseCount = this.floatingUseCount + other.floatingUseCount,
                borrowedUseCount = this.borrowedUseCount + other.borrowedUseCount
            };
        }
        /// <summary>
        /// Builds a string from the fields that Equals compares for the entry's kind. Borrowed
        /// entries leave out borrowContext, so equal entries always produce the same string and
        /// hash. Marker text such as "NOSTART" stands in for missing dates so the remaining fields
        /// keep their place in the string.
        /// </summary>
        public override int GetHashCode()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(this.featureName);
            sb.Append(this.isBorrowed.ToString());
            if (isBorrowed)
            {
                if (this.borrowStartTime != null) sb.Append(this.borrowStartTime.GetHashCode().ToString());
                else sb.Append("NOBSTART");

                if (this.borrowEndTime != null) sb.Append(this.borrowEndTime.GetHashCode().ToString());
                else sb.Append("NOBEND");
            }
            else
            {
                sb.Append(this.serialNumber);
                sb.Append(this.productName);
                sb.Append(this.version);
                sb.Append(this.server);

                if (this.startDate != null) sb.Append(this.startDate.GetHashCode().ToString());
                else sb.Append("NOSTART");

                if (this.expiryDate != null) sb.Append(this.expiryDate.GetHashCode().ToString());
                else sb.Append("NOEND");

                sb.Append(this.maxBorrowHours.ToString());
            }

            return sb.ToString().GetHashCode();
        }
        /// <summary>
        /// Compares raw fields with case-sensitive string equality, unlike EqualForBorrow. Borrowed
        /// entries match on name, borrow times and context. Other entries match on every identity
        /// field, but the counts are never compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;

            FeatureInfo that = obj as FeatureInfo;
            if (that == null) return false;

            if (this.isBorrowed != that.isBorrowed) return false;

            if (this.isBorrowed)
            {
                if (this.featureName != that.featureName) return false;
                if (this.borrowStartTime != that.borrowStartTime) return false;
                if (this.borrowEndTime != that.borrowEndTime) return false;
                if (this.borrowContext != that.borrowContext) return false;
            }
            else
            {
                if (this.serialNumber != that.serialNumber) return false;
                if (this.featureName != that.featureName) return false;
                if (this.productName != that.productName) return false;
                if (this.version != that.version) return false;
                if (this.server != that.server) return false;
                if (this.startDate != that.startDate) return false;
                if (this.expiryDate != that.expiryDate) return false;
                if (this.maxBorrowHours != that.maxBorrowHours) return false;
            }

            return true;
        }

        public FeatureInfo()
        {
            // Lets Model check which assembly is constructing the object.
            Model.VerifyCaller(Assembly.GetCallingAssembly());
            isBorrowed = false;
        }

        public FeatureInfo(string featureName, DateTime borrowStartTime, DateTime borrowEndTime, BorrowContext borrowContext)
        {
            // FeatureName goes through the property setter, so quotes and whitespace are trimmed
            // just as for served entries.
            Model.VerifyCaller(Assembly.GetCallingAssembly());
            isBorrowed = true;
            FeatureName = featureName;
            this.borrowStartTime = borrowStartTime;
            this.borrowEndTime = borrowEndTime;
            this.borrowContext = borrowContext;
        }
        /// <summary>
        /// Converts time_t seconds to DateTime, for example 86400 becomes 1970-01-02 00:00. The
        /// argument expressions run in this constructor, so GetCallingAssembly there returns this
        /// constructor's caller, and VerifiedOrigin checks it before the chained constructor runs.
        /// </summary>
        public FeatureInfo(string featureName, long TIME_T_borrowStartTime, long TIME_T_borrowEndTime, BorrowContext borrowContext)
            : this(featureName,
                VerifiedOrigin(Assembly.GetCallingAssembly()).AddSeconds(TIME_T_borrowStartTime),
                TIME_T_ORIGIN.AddSeconds(TIME_T_borrowEndTime),
                borrowContext)
        {
        }
        /// <summary>
        /// Has DateTimeKind.Unspecified; IsExpired nevertheless compares the converted end time
        /// against DateTime.UtcNow.
        /// </summary>
        private static DateTime TIME_T_ORIGIN = new DateTime(1970, 1, 1);
        private static DateTime VerifiedOrigin(Assembly caller)
        {
            Model.VerifyCaller(caller);
            return TIME_T_ORIGIN;
        }
        public bool IsBorrowed { get { return isBorrowed; } }
        public BorrowContext BorrowContext { get { return borrowContext; } }

        // These static methods are passed as Predicate<FeatureInfo> delegates to several BCL List methods
        public static bool Borrowed(FeatureInfo feature) { return feature.IsBorrowed; }
        public static bool NotBorrowed(FeatureInfo feature) { return !FeatureInfo.Borrowed(feature); }

        /// <summary>
        /// Ignores version, unlike EqualForBorrow.
        /// </summary>
        public bool FeatureNameEqual(FeatureInfo other)
        {
            return this.FeatureName.ToLower() == other.FeatureName.ToLower();
        }

        public DateTime? BorrowStartTime { get { return borrowStartTime; } }
        public DateTime? BorrowEndTime { get { return borrowEndTime; } }

        public string FeatureName 
        { 
            get 
            {
                return featureName; 
            } 
            set 
            {
                // Quotes are stripped before whitespace. "\" ABC \"" becomes " ABC " and then
                // "ABC", but " \"ABC\"" keeps its quotes because the first character is a space.
                // Null is stored as an empty string.
                if (value == null) featureName = string.Empty;
                else featureName = value.Trim(new char[] { '"' }).Trim();
            }
        }
        public string ProductName
        {
            get
            {
                return productName;
            }
            set
            {
                if (value == null) productName = string.Empty;
                else productName = value.Trim(new char[] { '"' }).Trim(); 
            }
        }
        public DateTime? ExpiryDate { get { return expiryDate; } set { expiryDate = value; } }
        public DateTime? StartDate { get { return startDate; } set { startDate = value; } }
        public string Version
        {
            get
            {
                // The display value for borrowed entries is replaced, while Equals, GetHashCode
                // and the merges still use the raw field.
                if (this.IsBorrowed) return CoreStrings.BorrowVersionUnknown; 
                return version;
            }
            set
            {
                if (value == null) version = string.Empty;
                else version = value.Trim(new char[] { '"' }).Trim(); 
            }
        }
        public double VersionAsDouble
        {
            get
            {
                if (string.IsNullOrEmpty(this.Version)) return 0;
                try
                {
                    return Convert.ToDouble(this.Version);
                }
                catch
                {
                    return 0;
                }
            }
        }
        public string SerialNumber
        {
            get
            {
                if (this.IsBorrowed) return CoreStrings.BorrowSerialNumberNotApplicable; 
                return serialNumber;
            }

            set
            {
                if (value == null) serialNumber = string.Empty;
                else serialNumber = value.Trim(new char[] { '"' }).Trim();
            }
        }
        public string Server
        {
            get 
            {
                // Borrowed entries show local text chosen by their BorrowContext; an unrecognised
                // context gets the general local-borrowed text.
                if (this.IsBorrowed)
                {
                    switch (this.BorrowContext)
                    {
                        case BorrowContext.User: return CoreStrings.LocalBorrowedUser;
                        case BorrowContext.System: return CoreStrings.LocalBorrowedSystem;
                        default: return CoreStrings.LocalBorrowed;
                    }

                }
                // A zero count with an empty server field is shown as local node-locked; otherwise
                // the raw server name is returned.
                if (this.IsNodeLocked && this.IsNotServed) return CoreStrings.LocalNodeLocked;
                return server; 
            }
            set
            {
                if (value == null) server = string.Empty;
                else server = value.Trim(new char[] { '"' }).Trim(); 
            }
        }
        public int AvailableCount { get { return availableCount; } set { availableCount = value; } }
        public int TotalUseCount { get { return totalUseCount; } set { totalUseCount = value; } }
        public int ProcessUseCount { get { return processUseCount; } set { processUseCount = value; } }
        public int FloatingUseCount { get { return floatingUseCount; } set { floatingUseCount = value; } }
        public int BorrowedUseCount { get { return borrowedUseCount; } set { borrowedUseCount = value; } }
        public int MaxBorrowHours { get { return maxBorrowHours; } set { maxBorrowHours = value; } }
        /// <summary>
        /// Reads the raw field, so borrowed entries, which have no server set, count as not served.
        /// </summary>
        public bool IsNotServed { get { return string.IsNullOrEmpty(server); } }

        /// <summary>
        /// Static and shared by all instances, so one DNS lookup serves every feature for up to a
        /// minute. These fields are read and written without a lock.
        /// </summary>
        private static IPHostEntry ipHostEntry = null;
        private static DateTime lastHostEntryCheck = new DateTime(1, 1, 1);
        private static TimeSpan hostEntryCheckInterval = new TimeSpan(0, 1, 0); // one minute
        /// <summary>
        /// Tries cheap checks first: loopback literals and the local machine name. It asks DNS only
        /// after those fail. All comparisons are made against the lowercased server name, and a
        /// null name throws.
        /// </summary>
        private static bool IsItMe(string serverName)
        {
            // reasonable quick and efficient checks, don't want to ask DNS if it's about "me"

            serverName = serverName.ToLower();
            if (serverName == "127.0.0.1") return true;
            if (serverName == "localhost") return true;

            string hostName = Dns.GetHostName();
            if (serverName == hostName.ToLower()) return true;

            // if we haven't done it lately
            DateTime now = DateTime.UtcNow;
            // Refreshes when nothing is cached or the cache is older than one minute. After a
            // failed lookup the timestamp is left unchanged and the entry is null, so the next
            // call tries again.
            if (ipHostEntry == null || now - lastHostEntryCheck > hostEntryCheckInterval)
            {
                // ask Dns.GetHostEntry Exception-free
                try
                {
                    // remember in case there was an exception
                    ipHostEntry = Dns.GetHostEntry(hostName);
                    lastHostEntryCheck = now;
                    Tracer.TraceVerbose(
                        "Retrieved IPHostEntry for server \"{0}\".",
                        serverName);
                }
                catch
                {
                    ipHostEntry = null;
                }
            }

            if (ipHostEntry == null)
            {
                Tracer.TraceCritical(
                    "Couldn't retrieve IPHostEntry for server \"{0}\".",
                    serverName);

                return false;
            }


            // Matches on the resolved host name or on any of its addresses in string form.
            if (serverName == ipHostEntry.HostName.ToLower()) return true;

            foreach (IPAddress ipa in ipHostEntry.AddressList)
            {
                if (serverName == ipa.ToString()) return true;
            }
            return false;

        }

        public bool IsServedRemotely
        {
            get
            {
                // A cached answer is returned without another DNS check.
                if (isServedRemotely != null)
                {
                    if (!(bool) isServedRemotely || isServedRemotely == null)
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }

                // An entry with no server is treated as local, and that answer is cached as well.
                if (string.IsNullOrEmpty(this.server))
                {
                    isServedRemotely = false;
                    return false;
                }
                bool youIt = FeatureInfo.IsItMe(server);

                isServedRemotely = youIt ? false : true;
                return !youIt;
            }
        }
        /// <summary>
        /// Returns null when there is no expiry, and zero once the expiry has passed. Otherwise it
        /// returns the time left, measured against UtcNow, so ExpiryDate is treated as UTC. For
        /// example, an expiry at 10:00 with now at 09:30 gives 30 minutes.
        /// </summary>
        public TimeSpan? TimeToExpiration
        {
            get
            {
                if (this.ExpiryDate == null) return null;
                DateTime now = DateTime.UtcNow;
                if (now > this.ExpiryDate) return new TimeSpan(0);
                return (this.ExpiryDate.Value - now).Duration();
            }
        }
        public bool IsExpired
        {
            get
            {
                // A borrowed entry without an end time counts as expired; otherwise it expires
                // when its end time is earlier than UtcNow.
                if (this.IsBorrowed)
                {
                    if(borrowEndTime == null) return true;
                    DateTime endOfBorrow = (DateTime)borrowEndTime;
                    return endOfBorrow < DateTime.UtcNow;
                }

                TimeSpan? timeToExpiration = this.TimeToExpiration;
                if (timeToExpiration == null) return false;
                // A zero TimeSpan means the expiry is now or already past; a feature without an
                // expiry never expires.
                if (new TimeSpan(0) == timeToExpiration)
                    return true;
                return false;
            }
        }
        public bool IsStartDateInFuture
        {
            get
            {
                if (this.StartDate == null) return false;
                DateTime d1 = (DateTime)this.StartDate;

                DateTime now = DateTime.UtcNow;
                // Compares the start date against today's UTC date at midnight. A start at today
                // 00:00 is not in the future, but a start at today 08:00 is, because it is later
                // than midnight.
                DateTime d2 = new DateTime(now.Year, now.Month, now.Day);
                if (d2 < d1) return true;

                return false;
            }
        }
        // but not expired
        public bool IsBetweenStartAndEndDates
        {
            get
            {
                if (this.IsExpired) return false;
                if (this.IsStartDateInFuture) return false;
                return true;
            }
        }

        public bool IsNodeLocked
        {
            // Any entry with a zero available count counts as node-locked, whether served or not.
            get { return 0 == this.AvailableCount; }
        }

        public bool IsBorrowable
        {
            get 
            {
                // Requires a server, at least one seat more than those in use, a positive
                // borrow-hours limit, and the current time within the start and end dates.
                return !this.IsNotServed && 
                        this.AvailableCount > this.TotalUseCount &&
                        (this.MaxBorrowHours > 0) && this.IsBetweenStartAndEndDates;
            }
        }

        public enum CantBorrowReason
        {
            None,
            NotBorrowable,
            BlockedByNodeLocked,
            AlreadyBorrowed,
            NoneAvailable,
            Expired,
            StartDateInFuture
        }

        public CantBorrowReason CantBorrowReasonGivenList(List<FeatureInfo> featureList)
        {
            // Checks run in a fixed order and the first failure is reported. For example, a served
            // entry with no borrow hours reports NotBorrowable even when it is also expired.
            if (this.IsNotServed) return CantBorrowReason.NotBorrowable;
            if (MaxBorrowHours <= 0) return CantBorrowReason.NotBorrowable;

            if (this.IsBorrowed) return CantBorrowReason.AlreadyBorrowed;

            if (this.TotalUseCount >= this.AvailableCount) return CantBorrowReason.NoneAvailable;

            if (this.IsExpired) return CantBorrowReason.Expired;

            if (this.IsStartDateInFuture) return CantBorrowReason.StartDateInFuture;

            // Borrowing is blocked by any local, unexpired node-locked entry with the same name
            // and version. This match is case-sensitive and uses the Version display value.
            // featureList must not be null once this loop is reached.
            foreach (FeatureInfo f in featureList)
            {
                if (f.IsNodeLocked && 
                    f.IsNotServed && 
                    !f.IsExpired &&
                    this.FeatureName == f.FeatureName &&
                    this.Version == f.Version)
                    return CantBorrowReason.BlockedByNodeLocked;
            }
            return CantBorrowReason.None;
        }

        // be careful about version until we're fully coalescing by assuming less than 10 versions of features, or... 
        public bool ComesBefore(FeatureInfo item, FeatureInfo.SortOrder sortOrder)
        {
            int result1;
            switch (sortOrder)
            {
                // Product name comes first; equal product names fall through to the full
                // FeatureName ordering.
                case SortOrder.ProductName:
                    result1 = this.ProductName.CompareTo(item.ProductName);
                    if (result1 < 0) return true;
                    if (result1 > 0) return false;
                    // fall through
                    goto case SortOrder.FeatureName;
                    
                case SortOrder.FeatureName:
                    result1 = this.FeatureName.CompareTo(item.FeatureName);
                    if (result1 < 0) return true;
                    if (result1 > 0) return false;

                    result1 = this.Version.CompareTo(item.Version);
                    if (result1 < 0) return true;
                    if (result1 > 0) return false;

                    // SerialNumber and Server compare their display values, so borrowed entries
                    // compare using the placeholder texts.
                    result1 = this.SerialNumber.CompareTo(item.SerialNumber);
                    if (result1 < 0) return true;
                    if (result1 > 0) return false;

                    result1 = this.Server.CompareTo(item.Server);
           
                    if (result1 < 0) return true;
                    if (result1 > 0) return false;
                    break;

                case SortOrder.None:
                // ScaleCountAsc also lands here, so that order never puts one entry before
                // another.
                default:
                    return false;
            }
            return false;
        }

        public enum SortOrder
        {
            None,
            FeatureName, // sort by this first
            ProductName,
            ScaleCountAsc
        }
    }
}
