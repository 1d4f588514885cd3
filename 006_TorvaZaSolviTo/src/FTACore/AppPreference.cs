/*
 * Reads and writes the activation settings under one HKLM subkey through the shared RegistryOp.
 * Each numeric setting has a min, max and default. Values are clamped into range both when read
 * and when written, so out-of-range registry data never reaches callers. Setters first check the
 * matching Security.Allows flag and return false without writing if it is off. Log file, help
 * directory and support phone come from other keys, with built-in defaults when absent. A
 * product-name cache is kept per lowercase feature name.
 */
using System;
using System.IO;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Encapsulates access to ActivationUtility-specific preferences in the Registry.
    /// </summary>
    public sealed class AppPreference : Singleton<AppPreference>
    {
        /// <summary>
        /// Each default lies inside its min..max range, and every min is below its max as Constrain
        /// requires.
        /// </summary>
        public const int MinClientCheckInterval = 30;
        public const int MaxClientCheckInterval = 360;
        public const int DefaultClientCheckInterval = 120;

        public const int MinConnectionRetries = 2;
        public const int MaxConnectionRetries = 3;
        public const int DefaultConnectionRetries = 3;

        public const int MinRetryInterval = 30;
        public const int MaxRetryInterval = 360;
        public const int DefaultRetryInterval = 60;

        public const int MinTCPTimeout = 30;
        public const int MaxTCPTimeout = 9000;
        public const int DefaultTCPTimeout = 7200;

        private const string OurHKLMSubkey = @"SOFTWARE\Fenlevio Software\SolviTo Activation";

        private const string ProductCachePath = OurHKLMSubkey + @"\Product Name Cache\";

        private const string ConnectionRetriesValueName = "Retries";
        private const string RetryIntervalValueName = "Retry Interval";
        private const string TCPTimeoutValueName = "TCP Timeout";

        /// <summary>
        /// Fetched once, when the single AppPreference is created through
        /// Singleton&lt;AppPreference&gt;.
        /// </summary>
        private RegistryOp reg = Singleton<RegistryOp>.SharedInstance;
        #region singleton

        /// <summary>
        /// Must stay non-public: Singleton&lt;T&gt; throws InvalidOperationException for any type
        /// with a public constructor.
        /// </summary>
        private AppPreference()
        {
        }
        #endregion
        #region private
        /// <summary>
        /// These overloads fix the subkey to OurHKLMSubkey. The default is returned when the value
        /// is absent, and publishExceptions is passed through unchanged.
        /// </summary>
        private string GetAppPreference(string valueName, string defaultValue, bool publishExceptions)
        {
            return reg.GetHKLMValue(OurHKLMSubkey, valueName, defaultValue, publishExceptions);
        }
        private int GetAppPreference(string valueName, int defaultValue, bool publishExceptions)
        {
            return reg.GetHKLMValue(OurHKLMSubkey, valueName, defaultValue, publishExceptions);
        }
        private bool SetAppPreference(string valueName, object value, bool publishExceptions)
        {
            return reg.SetHKLMValue(OurHKLMSubkey, valueName, value, publishExceptions);
        }

        /// <summary>
        /// Clamps into [minValue, maxValue]. For example, Constrain(500, 30, 360) gives Min(500,
        /// 360) = 360, then Max(360, 30) = 360, while Constrain(10, 30, 360) gives 30. Equal or
        /// inverted bounds throw ArgumentException.
        /// </summary>
        private int Constrain(int preferredValue, int minValue, int maxValue)
        {
            if(minValue >= maxValue) throw new ArgumentException();
            return Math.Max(Math.Min(preferredValue, maxValue), minValue);
        }
        #endregion
        public string GetLogFile()
        {
            string defaultLogFile = Path.Combine(PathElementLocal.Default, "Logs\\RSsvr.log");
            return reg.GetHKLMValue(@"SOFTWARE\FLEXlm License Manager\SolviTo Activation Service", "LMGRD_LOG_FILE", defaultLogFile, false);
        }
        public string GetHelpDirectory()
        {
            string defaultHelpDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), @"Fenlevio\Help");
            return reg.GetHKLMValue(@"SOFTWARE\Fenlevio Software\Setup\Default\Common", "ELDENIACommonHelpDir", defaultHelpDir, false);
        }

        public string SupportPhoneNumber
        {
            get
            {
                // We allow third parties to override our support phone number, but if they haven't, then send them to us.
                return reg.GetHKLMValue(@"SOFTWARE\Fenlevio Software\SolviTo Activation\Support", "VoiceLine1", CoreStrings.SupportPhoneNumber, false);
            }
        }

        /// <summary>
        /// Stored as an integer; any non-zero value means true, and a missing value falls back to
        /// 0, meaning false.
        /// </summary>
        public bool UseQAServer { get { return GetAppPreference("UseQAServer", 0 /*false*/, false) != 0; } }
        
        public bool UseSoapTrace { get { return GetAppPreference("UseSoapTrace", 0 /*false*/, false) != 0; } }
        public bool UseSoapExtensionTrace { get { return GetAppPreference("UseSoapExtensionTrace", 0 /*false*/, false) != 0; } }

        public string ToolsDirectory
        {
            // Unlike the other getters here, this passes publishExceptions as true; a missing
            // value gives an empty string.
            get { return GetAppPreference("Tools Directory", string.Empty, true); }
        }

        public string GetProductNameForFeatureName(string featureName)
        {
            // Lowercasing the feature name makes lookups case-insensitive, and a null result
            // becomes an empty string so callers need no null check.
            string retval = reg.GetHKLMValue(ProductCachePath, featureName.ToLower(), string.Empty, false);
            if (retval == null) return string.Empty;
            return retval;
        }

        public void SetProductNameForFeatureName(string featureName, string productName)
        {
            // Stores under the lowercase name so GetProductNameForFeatureName finds it regardless
            // of the caller's casing.
            reg.SetHKLMValue(ProductCachePath, featureName.ToLower(), productName, true);
        }

        public int ConnectionRetries
        {
            get
            {
                // Clamping on read covers hand-edited registry data: a stored 10 is reported as
                // MaxConnectionRetries, 3.
                int value = GetAppPreference(ConnectionRetriesValueName, DefaultConnectionRetries, false);
                return Constrain(value, MinConnectionRetries, MaxConnectionRetries);
            }
        }
        public bool SetConnectionRetries(int value)
        {
            // Returns false without writing when not permitted; otherwise the result is whatever
            // SetHKLMValue reports for the clamped value.
            if (!Security.Allows.ModifyingConnectionRetries) return false;
            int constrainedValue = Constrain(value, MinConnectionRetries, MaxConnectionRetries);
            return SetAppPreference(ConnectionRetriesValueName, constrainedValue, false);
        }

        public int RetryInterval
        {
            get
            {
                int value = GetAppPreference(RetryIntervalValueName, DefaultRetryInterval, false);
                return Constrain(value, MinRetryInterval, MaxRetryInterval);
            }
        }
        public bool SetRetryInterval(int value)
        {
            // Same pattern as SetConnectionRetries: permission check, clamp to 30..360, then
            // write.
            if (!Security.Allows.ModifyingRetryInterval) return false;
            int constrainedValue = Constrain(value, MinRetryInterval, MaxRetryInterval);
            return SetAppPreference(RetryIntervalValueName, constrainedValue, false);
        }

        public int TCPTimeout
        {
            get
            {
                int value = GetAppPreference(TCPTimeoutValueName, DefaultTCPTimeout, false);
                return Constrain(value, MinTCPTimeout, MaxTCPTimeout);
            }
        }
        public bool SetTCPTimeout(int value)
        {
            // Same pattern: permission check, clamp to 30..9000, then write.
            if (!Security.Allows.ModifyingTCPTimeout) return false;
            int constrainedValue = Constrain(value, MinTCPTimeout, MaxTCPTimeout);
            return SetAppPreference(TCPTimeoutValueName, constrainedValue, false);
        }
    }
}
