using Microsoft.Win32;

namespace TorvaZa.SolviTo.FTACore
{
	/// <summary>
	/// User-controllable preferences.
	/// 
	/// Inspecifically, this class manages reading and updating values held in
	/// the user's area of the registry (HKCU).
	/// </summary>
	public sealed class UserPreference : Singleton<UserPreference>
	{
		private const string OurHKCUSubkey = @"SOFTWARE\Fenlevio Software\SolviTo Activation";
		private RegistryOp reg = Singleton<RegistryOp>.SharedInstance;

		UserPreference() {
		}

		private object GetUserPreference(string valueName, object defaultValue, bool publishExceptions) {
			return reg.GetHKCUValue(OurHKCUSubkey, valueName, defaultValue, publishExceptions);
		}

		private bool SetUserPreference(string valueName, object value, bool publishExceptions) {
			return reg.SetHKCUValue(OurHKCUSubkey, valueName, value, publishExceptions);
		}

		/// <summary>
		/// Any failure, including a stored value that is not a boxed int, falls back to the
		/// default.
		/// </summary>
		private int GetUserInteger(string valueName, int defaultValue, bool publishExceptions) {
			try {
				return (int) GetUserPreference(valueName, defaultValue, publishExceptions);
			} catch {
				return defaultValue;
			}
		}

		/// <summary>
		/// -1 means "not read yet". The static cache is shared by the whole process, so registry
		/// changes after the first read are not seen. A stored -1 is re-read on every access.
		/// </summary>
		private static int cachedBorrowRetries = -1;
		public int BorrowRetries {
			get {
				// Cache this value, since we hit it so hard during borrow processing...
				if (-1 == cachedBorrowRetries) {
					cachedBorrowRetries = GetUserInteger("BorrowRetries", 3, false);
				}
				return cachedBorrowRetries;
			}
		}

		private static int cachedBorrowRetryDelay = -1;
		public int BorrowRetryDelay {
			get {
				if (-1 == cachedBorrowRetryDelay) {
					cachedBorrowRetryDelay = GetUserInteger("BorrowRetryDelay", 300, false);
				}
				return cachedBorrowRetryDelay;
			}
		}

		private static int cachedReturnRetries = -1;
		public int ReturnRetries {
			get {
				// Cache this value, since we hit it so hard during borrow processing...
				if (-1 == cachedReturnRetries) {
					cachedReturnRetries = GetUserInteger("ReturnRetries", 3, false);
				}
				return cachedReturnRetries;
			}
		}

		private static int cachedReturnRetryDelay = -1;
		public int ReturnRetryDelay {
			get {
				if (-1 == cachedReturnRetryDelay) {
					cachedReturnRetryDelay = GetUserInteger("ReturnRetryDelay", 300, false);
				}
				return cachedReturnRetryDelay;
			}
		}
	}
}
