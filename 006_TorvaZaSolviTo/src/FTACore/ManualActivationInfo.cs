/*
 * Holds the fields an author enters for a manual license activation, checks each one, and hashes
 * them into two short checksums. Subclasses turn the same fields into license text and a file
 * name. String setters trim their input, and each Is...Ok property tests one rule. The flags
 * IsUpgrade, IsNodeLocked and IsFloating are derived from previousVersion and numberOfActivations
 * rather than set directly. Checksum1 covers the core fields and Checksum2 the bundle fields, both
 * through HashString.
 */
using System;
using System.Linq;
using System.Text;

namespace TorvaZa.SolviTo.FTACore
{
    public abstract class ManualActivationInfo
    {
        /// <summary>
        /// One MD5 instance reused by every HashString call on this object.
        /// </summary>
        protected System.Security.Cryptography.MD5 md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();

        private string serialNumber = string.Empty;
        private string hostID = string.Empty;
        private string activationName = string.Empty;
        private string productName = string.Empty;
        private string licenseSerialNumber = string.Empty;
        private string version = string.Empty;
        private string previousVersion = string.Empty;
        /// <summary>
        /// Starts at -1 so IsNumberOfActivationsOk fails until a count of zero or more is set.
        /// </summary>
        private int numberOfActivations = -1;
        private string serverName = string.Empty;
        private string signature = string.Empty;
        private string bundleComponents = string.Empty;
        private string bundleOptions = string.Empty;
        private string bundleSignature = string.Empty;

        /// <summary>
        /// These flags default to false; the bundle, borrow, expiry and start-date fields are
        /// ignored by the checks and checksums until their flag is set.
        /// </summary>
        private bool isBorrowable = false;
        private bool isDateExpiring = false;
        private bool isStartDateSpecified = false;
        private int maxBorrowHours;
        private DateTime expirationDate;
        private DateTime startDate;
        private bool isBundle = false;

        /// <summary>
        /// Midnight of the construction date; the expiration check and subclasses compare against
        /// this rather than the current time.
        /// </summary>
        protected DateTime today;
        public ManualActivationInfo()
        {
            DateTime t = DateTime.Now;
            today = new DateTime(t.Year, t.Month, t.Day);
        }

        #region Properties
        public string Signature { 
            get { return signature; } 
            // Trim on null throws, so callers must pass a string here and to the other trimming
            // setters.
            set { signature = value.Trim(); }
        }

        // Winsock is 60
        // Local matches 60
        public bool IsSignatureOk { get { return signature.Length == 60; } }

        public string BundleSignature
        {
            get { return bundleSignature; }
            set { bundleSignature = value.Trim(); }
        }

        // Winsock is 60
        // Local is 60
        public bool IsBundleSignatureOk
        {
            get 
            {
                // Only bundles need a bundle signature; otherwise any value passes.
                if (!isBundle)
                    return true;

                return bundleSignature.Length == 60; 
            } 
        }

        public string SerialNumber
        {
            get { return serialNumber; }
            set { serialNumber = value.Trim(); }
        }

        // Winsock is 10 digits
        // Local is 10 digits
        public bool IsSerialNumberOk { get { return serialNumber.Length == 10; } }

        public string HostID
        {
            get { return hostID; }
            set { hostID = value.Trim(); }
        }

        public string ActivationName
        {
            get { return activationName; }
            set { activationName = value.Trim(); }
        }

        // Winsock is 13 char with a "period" in the middle.
        // Local is 13 char with a "period" in the middle.
        public bool IsActivationNameOk
        {
            get
            {
                // Examples: ab.cd passes; .abc and abc. fail on their ends; abcdef fails for lack
                // of a period; any 14-character name fails on length.
                if (string.IsNullOrEmpty(activationName))
                    return false;

                // 13 char and no more.
                if (activationName.Length > 13)
                    return false;

                // You can't begin or end with a "."
                if (activationName.StartsWith(".") || activationName.EndsWith("."))
                    return false;

                // You must contain a period
                if (!activationName.Contains("."))
                    return false;

                return true;
            }
        }

        public string ProductName
        {
            get { return productName; }
            set { productName = value.Trim(); }
        }

        public string LicenseSerialNumber
        {
            get { return licenseSerialNumber; }
            set { licenseSerialNumber = value.Trim(); }
        }

        public string Version
        {
            get { return version; }
            set { version = value.Trim(); }
        }

        // Winsock is form 0.00 to 99.00
        // Local matches the same
        public bool IsVersionOk
        {
            get
            {
                if (string.IsNullOrEmpty(version))
                    return false;

                // Parses with the invariant culture so 1.50 reads the same under any locale. For
                // an upgrade the new version must be strictly greater: 2.0 over 1.5 passes, while
                // 1.5 over 1.5 fails. A value that will not parse, whether version or
                // previousVersion, lands in the catch and returns false.
                try
                {
                    double i = Convert.ToDouble(version, System.Globalization.CultureInfo.InvariantCulture);
                    if (IsUpgrade && IsPreviousVersionOk)
                    {
                        double previous = Convert.ToDouble(previousVersion, System.Globalization.CultureInfo.InvariantCulture);
                        if (i <= previous)
                            return false;
                    }
                }
                catch
                {
                    return false;
                }

                return true;
            }
        }
        
        public string PreviousVersion { 
            get { return previousVersion; } 
            set { previousVersion = value.Trim(); }
        }

        // Winsock is form 0.00 to 99.00
        // Local matches the same
        public bool IsPreviousVersionOk
        {
            get
            {
                if (string.IsNullOrEmpty(version))
                    return true;

                try
                {
                    Convert.ToDouble(version, System.Globalization.CultureInfo.InvariantCulture);
                }
                catch
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Any non-empty previous version makes this an upgrade, which the FLEX subclass writes as
        /// an UPGRADE line instead of INCREMENT.
        /// </summary>
        public bool IsUpgrade { get { return !string.IsNullOrEmpty(previousVersion); } }

        public int NumberOfActivations
        {
            get { return numberOfActivations; }
            set { numberOfActivations = value; }
        }

        // Winsock is >= 0
        // Local is >= 0
        public bool IsNumberOfActivationsOk { get { return numberOfActivations >= 0; } }

        // number of activations = 0 = node locked, = 1 - n is floating.
        public bool IsNodeLocked { get { return 0 == numberOfActivations; } }
        /// <summary>
        /// Negative counts, including the -1 default, also read as floating;
        /// IsNumberOfActivationsOk is what rejects them.
        /// </summary>
        public bool IsFloating { get { return !IsNodeLocked; } }

        /// <summary>
        /// Reads as empty whenever node-locked, even if a name was set; the stored value is kept
        /// and returns once the count makes the license floating again.
        /// </summary>
        public string ServerName
        {
            get
            {
                if (IsNodeLocked)           // if we are nodelocked, we really don't care about server names ourselves.  They could exist if an author specified them, but we don't need them.
                    return string.Empty;

                return serverName;
            }
            set { serverName = value.Trim(); }
        }


        public bool IsBorrowable
        {
            get { return isBorrowable; }
            set { isBorrowable = value; }
        }

        public bool IsDateExpiring
        {
            get { return isDateExpiring; }
            set { isDateExpiring = value; }
        }

        public bool IsStartDateSpecified
        {
            get { return isStartDateSpecified; }
            set { isStartDateSpecified = value; }
        }

        public int MaxBorrowHours
        {
            get { return maxBorrowHours; }
            set { maxBorrowHours = value; }
        }

        // Winsock is if (borrowable) then "> 0"
        // Local is if (borrowable) then "> 0"
        public bool IsMaxBorrowDaysOk
        {
            get 
            {
                // A borrowable license needs at least one hour; a non-borrowable one passes
                // whatever the value.
                if (!IsBorrowable)
                    return true;

                return maxBorrowHours > 0; 
            } 
        }

        public DateTime ExpirationDate
        {
            get { return expirationDate; }
            set { expirationDate = value; }
        }

        // Winsock is if (expiring) then not in the past
        // Local is if (expiring) then not in the past
        public bool IsExpirationDateOk
        {
            get 
            {
                if (!IsDateExpiring)
                    return true;    // if we aren't expiring, then all expiration dates are fine

                // Strictly later than today's midnight: an expiration at midnight today fails,
                // while any time later today or any later date passes.
                return expirationDate > today; 
            } 
        }

        public DateTime StartDate
        {
            get { return startDate; }
            set { startDate = value; }
        }

        // Winsock is no start date is same as today.
        // Local is no start date is same as today. (no restriction)
        public bool IsStartDateOk
        {
            get { return IsStartDateSpecified || true; }
        }

        public bool IsBundle
        {
            get { return isBundle; }
            set { isBundle = value; }
        }

        public string BundleComponents
        {
            get { return bundleComponents; }
            set { bundleComponents = value; }
        }

        // Winsock is (bundle) then length > 0.
        // Local is (bundle) then length > 0
        public bool IsBundleComponentsOk
        {
            get 
            {
                if (!isBundle)
                    return true;

                // BundleComponents is stored without Trim, so whitespace alone counts toward the
                // length here.
                return bundleComponents.Length > 0; 
            } 
        }

        public string BundleOptions
        {
            get { return bundleOptions; }
            set { bundleOptions = value; }
        }


        // winsock result | packaged license of no options is NULL, so same for us.

        public bool IsBundleOptionsOk
        {
            get 
            {
                if (isBundle)
                    return true;    // the UI forces a NULL

                else
                    return true;    // if there are no options, and we are not a bundle, send back BLANK
            }
        }
        #endregion

        #region Checksum calculation
        /// <summary>
        /// Hashes the string's bytes under Encoding.Default with MD5, then folds the 16 hash bytes
        /// into one int. Each byte is XORed into the low bits and the value is shifted left by one,
        /// or by two once it has gone negative, because bit00 is never reset. Bits shifted past the
        /// top are dropped. Only the low 16 bits are kept, printed as exactly four uppercase hex
        /// digits, so 0x00AB gives 00AB.
        /// </summary>
        private string HashString(string s)
        {
            byte[] utf8 = System.Text.Encoding.Default.GetBytes(s);
            byte[] hash = md5.ComputeHash(utf8);

            int bit00 = 0;
            int rotatedSum = 426116119;
            foreach (byte b in hash)
            {
                rotatedSum ^= b;
                if (rotatedSum < 0)
                    bit00 = 1;
                rotatedSum <<= (1 + bit00);
            }
            rotatedSum &= 0xFFFF;
            return string.Format("{0:X4}", rotatedSum);
        }

        public string Checksum1
        {
            get
            {
                // Fields are joined by ^ in a fixed order, and optional ones leave an empty slot,
                // so each value keeps its position; changing the order, separators, casing or
                // number formats changes every checksum. Serial, host, product, server and
                // signature are upper-cased so their case does not matter, while activation name,
                // versions and license serial are hashed as entered.
                System.Text.StringBuilder computeBuilder = new System.Text.StringBuilder();
                computeBuilder.Append(serialNumber.ToUpper());
                computeBuilder.Append("^");
                computeBuilder.Append(hostID.ToUpper());
                computeBuilder.Append("^");
                computeBuilder.Append(activationName);
                computeBuilder.Append("^");
                computeBuilder.Append(productName.ToUpper());
                computeBuilder.Append("^");
                computeBuilder.Append(licenseSerialNumber);
                computeBuilder.Append("^");
                computeBuilder.Append(version);
                computeBuilder.Append("^");
                computeBuilder.Append(previousVersion);
                computeBuilder.Append("^");
                computeBuilder.Append(numberOfActivations.ToString());
                computeBuilder.Append("^");
                // Uses the stored serverName rather than the ServerName property, and only when
                // floating.
                if (IsFloating)     // winsock had an 'if (counted)' here
                    computeBuilder.Append(serverName.ToUpper());
                computeBuilder.Append("^");
                computeBuilder.Append(signature.ToUpper());
                computeBuilder.Append("^");
                if (IsBorrowable)
                    computeBuilder.Append(maxBorrowHours.ToString());
                computeBuilder.Append("^");
                // Ticks include the time of day, so two expiration dates on the same day with
                // different times hash differently.
                if (IsDateExpiring)
                    computeBuilder.Append(expirationDate.Ticks.ToString());
                computeBuilder.Append("^");
                if (IsStartDateSpecified)
                    computeBuilder.Append(startDate.Ticks.ToString());

                return HashString(computeBuilder.ToString());
            }
        }

        public string Checksum2
        {
            get
            {
                // Without a bundle the input is just ^, so every non-bundle instance gets the same
                // Checksum2.
                System.Text.StringBuilder computeBuilder = new System.Text.StringBuilder();
                computeBuilder.Append("^");
                if (isBundle)
                {
                    computeBuilder.Append(bundleComponents);
                    computeBuilder.Append("^");
                    computeBuilder.Append(bundleOptions);
                    computeBuilder.Append("^");
                    computeBuilder.Append(bundleSignature);
                }

                return HashString(computeBuilder.ToString());
            }
        }
        #endregion

        #region abstract methods
        /// <summary>
        /// Subclasses build the license text and file name from the properties above.
        /// </summary>
        public abstract string ActivationText { get; }

        public abstract string FileName { get; }
        #endregion
    }
}
