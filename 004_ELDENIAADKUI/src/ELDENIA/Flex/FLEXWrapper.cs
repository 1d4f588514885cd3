#define WIN32
#define BIG_LOCKING

#region [rgn] Imports [10]
using System;
using ELDENIA.ADK.UI.Diagnostics;
#endregion  // [rgn] Imports [10]


namespace ELDENIA.Flex
{
    #region [rgn] Enumerations [010]
    // ----------------------------------------------------------------------
    // Enumerations
    // ----------------------------------------------------------------------

    public enum FLEX_ERRS
    {
        /// <summary>
        /// No explicit values, so each code is its position counting from FLEX_OK = 0, with
        /// FLEX_DEMO = 1. Inserting or reordering a member shifts every later code.
        /// </summary>
        FLEX_OK,					// Great Job!
        FLEX_DEMO,					// This is a demo copy
        FLEX_CHECKOUT_ERR,			// General checkout error
        FLEX_UNSPEC_ERR,			// Unidentified error
        FLEX_NEWJOB_ERR,			// could not set up job context
        FLEX_BAD_ARG,				// Illegal argument passed in
        FLEX_NO_JOB,				// No flex_job call has been issued
        FLEX_LOG_FAIL,				// Open of log failed
        FLEX_NO_NAME,				// No looker name given
        FLEX_NO_LICFILE,			// No license file name given
        FLEX_NO_SERVER,				// No license server machine name given
        FLEX_MAX_USERS,				// No more licenses
        FLEX_NO_FEATURE,			// Feature not in license file
        FLEX_HOST_ERR,				// Licensed Host Error
        FLEX_EXPIRED,				// license expired
        /// <summary>
        /// Value 15, between FLEX_EXPIRED (14) and FLEX_BADHOST (16).
        /// </summary>
        FLEX_SERVERLINES,
        FLEX_BADHOST,				// Using a date-limited host license.
        FLEX_CANTCONNECT,			// Can't connect to server
        FLEX_NOSERVSUPP,			// Server is not correct version
        FLEX_SERVBUSY,				// Server busy
        FLEX_OLDVER,				// Version too low.
        FLEX_TOOMANY,				// Too many queued
        FLEX_NO_ETHER,				// no ethernet address
        FLEX_NO_READLIC,			// Can't read license file
        FLEX_TOOEARLY,				// System clock set back
        FLEX_CLOCKBAD,				// system time tampered with
        /// <summary>
        /// Its position gives 26, which agrees with the value noted here and checks the count so
        /// far.
        /// </summary>
        FLEX_FEAT_EXCLUDE, /* =26 */	// feature excluded
        FLEX_FEAT_NOTINCLUDE,		// feature not included
        FLEX_NOSERVRESP,			// server did not respond
        FLEX_BADCHECKSUM,			// Bad Line checksum
        FLEX_NONETWORK,				// No network connection
        FLEX_NONETOBORROW,			/* No netwk conn for borrow */
        FLEX_NOBORROWSUPP,			// Server can't support borrow
        FLEX_SERVOLDVER,			// Server component too old
        FLEX_USER_BASED,			// Wrong server for user_based
        FLEX_MAXLIMIT,				// Hit user-based max limit
        FLEX_BADSYSDATE,			/* sys date check failed */
        FLEX_SERVER_REMOVED,		// Server was removed from file
        FLEX_HOSTDOWN,				// host_down set and is down
        FLEX_VENDOR_DOWN,			// Vendor daemon is down
        FLEX_RESVFOROTHERS,			// feature reserved for others
        FLEX_BORROW_TOOLONG,		// Borrow time too long
        FLEX_NODONGLE,				// No borrowable dongle
        FLEX_SERVER_MAXED_OUT,		// Appropriate License & server capacity EXHAUSTED
        FLEX_TSOK_ERR,				// system/kernel doesn't support TS
        FLEX_NODONGLEDRIVER,		// software protection not available
        FLEX_BORROW_EXPIRED,		// a borrowed license has timed out
        /// <summary>
        /// Last member, value 47.
        /// </summary>
        FLEX_BADCODE,				// License code is bad
    };

    /// <summary>
    /// Only the first value is set; the others follow as 1, 2 and 3.
    /// </summary>
    public enum FLEX_SYS_TYPE
    {
        FLEX_SYS_TYPE_WATTLOCK_FLEX = 0,

        FLEX_SYS_TYPE_FLEXLM_ONLY,

        FLEX_SYS_TYPE_WATTLOCK_ONLY,

        FLEX_SYS_TYPE_FLEX_WATTLOCK
    };

    public enum FLEX_LOCK_TYPE
    {
        /// <summary>
        /// Counts 0 to 3 in declaration order, so FLEX_DUP_NONE is 3.
        /// </summary>
        FLEX_DUP_HOST = 0,
        FLEX_DUP_USER,
        FLEX_DUP_HOSTUSER,
        FLEX_DUP_NONE
    };
    #endregion  // [rgn] Enumerations [010]

    #region [rgn] Delegates [020]
    // ----------------------------------------------------------------------
    // Delegates
    // ----------------------------------------------------------------------

    public delegate int FLEX_EXITCALL_CALLBACK_STD(String szJob);
    #endregion  // [rgn] Delegates [020]
}
