/*
 * Turns the validated fields of a manual activation into the text of a FLEX license file, and
 * names that file after the host ID. ActivationText first runs the inherited validity checks and
 * returns null if any fails. It then builds the file line by line from the same properties, using
 * the two static helpers to format dates and the signature. The file-name timestamp is taken once
 * when the object is created, so every read of FileName on one instance agrees.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FLEXAdapter
{
    internal class FLEXManualActivationInfo : ManualActivationInfo
    {
        /// <summary>
        /// Captured at construction in local time, as year through second with no separators, so
        /// every FileName read from this instance carries the same stamp.
        /// </summary>
        private string fileNameTimeStamp = DateTime.Now.ToString("yyyyMMddHHmmss");

        private static string FLEXDateFromDate(DateTime dateTime)
        {
            // Index 0 is a filler so DateTime.Month (1 to 12) picks the abbreviation directly; the
            // day is not zero-padded, so day 5 of month 3 yields 5-mar- followed by the year.
            List<string> monthList = new List<string>(new string[] {"---", "jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec"});
            string month = monthList[dateTime.Month];
            return string.Format("{0}-{1}-{2}", dateTime.Day, month, dateTime.Year);
        }

        /// <summary>
        /// Splits the signature into space-separated groups of four, so ABCDEFGH becomes ABCD EFGH
        /// and a 60-character signature becomes 15 groups; an empty string passes the length test
        /// and comes back empty.
        /// </summary>
        private static string SpaceOutSignature(string s)
        {
            if (s.Length % 4 != 0)        // if we don't divide evenly, don't space out signature
                return s;

            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            for (int i = 0; i <= s.Length-4; i += 4)
            {
                builder.Append(s.Substring(i,4));
                builder.Append(" ");
            }
            // Trim removes the space appended after the last group.
            return builder.ToString().Trim();
        }

        #region Overrides
        public override string ActivationText
        {
            get
            {
                // Any failed check yields null rather than a partial file, so callers must handle
                // a null result.
                if (!IsBundleComponentsOk)
                    return null;

                if (!IsBundleOptionsOk)
                    return null;

                if (!IsBundleSignatureOk)
                    return null;

                if (!IsExpirationDateOk)
                    return null;

                if (!IsMaxBorrowDaysOk)
                    return null;

                if (!IsNumberOfActivationsOk)
                    return null;

                if (!IsSerialNumberOk)
                    return null;

                if (!IsSignatureOk)
                    return null;

                if (!IsStartDateOk)
                    return null;

                if (!IsActivationNameOk)
                    return null;

                System.Text.StringBuilder builder = new System.Text.StringBuilder();
                builder.Append(string.Format(CoreStrings.ActFileCopyright, today.Year.ToString()));
               
                if (IsFloating)
                {
                    // ServerName is empty for node-locked licenses, but this branch runs only when
                    // floating; an empty name here falls back to this_host.
                    if (string.IsNullOrEmpty(ServerName))
                        builder.Append(string.Format("SERVER this_host {0}\r\nUSE_SERVER\r\nVENDOR flexsvr\r\n\r\n", HostID));   // no server name and floating

                    else
                        builder.Append(string.Format("SERVER {0} {1}\r\nUSE_SERVER\r\nVENDOR flexsvr\r\n\r\n", ServerName, HostID));   // floating
                }

                if (IsBundle)
                {
                    string options = string.IsNullOrEmpty(BundleOptions) ? "SUITE" : BundleOptions;
                    builder.Append(string.Format("PACKAGE {0} flexsvr {1} COMPONENTS=\"{2}\" OPTIONS={3} SIGN=\"{4}\"\r\n\r\n", 
                        new object[]{ActivationName, Version, BundleComponents, options, BundleSignature}));
                }

                if (IsUpgrade)
                    builder.Append(string.Format("UPGRADE {0} flexsvr {1} {2} ", ActivationName, PreviousVersion, Version));

                else
                    builder.Append(string.Format("INCREMENT {0} flexsvr {1} ", ActivationName, Version));

                if (IsDateExpiring)
                {
                    builder.Append(FLEXDateFromDate(this.ExpirationDate));
                    builder.Append(" ");
                }

                else
                    builder.Append("permanent ");

                // Node-locked means zero activations, written as uncounted; otherwise the count is
                // written. The trailing backslash, CRLF and tab continue the same license line
                // onto the next physical line.
                if (IsNodeLocked)
                    builder.Append("uncounted \\\r\n\t");
                else
                    builder.Append(string.Format("{0} \\\r\n\t", NumberOfActivations.ToString()));

                builder.Append(string.Format("VENDOR_STRING={0} ", SerialNumber));

                if (IsNodeLocked)
                    builder.Append(string.Format("HOSTID={0} ", HostID));

                if (IsBorrowable)
                    builder.Append(string.Format("BORROW={0} ", MaxBorrowHours.ToString()));

                // A product name containing a space is quoted so it stays a single value.
                if (ProductName.Contains(" "))
                    builder.Append(string.Format("vendor_info=\"PRODUCT_NAME:{0}\" \\\r\n\t", ProductName));
                else
                    builder.Append(string.Format("vendor_info=PRODUCT_NAME:{0} \\\r\n\t", ProductName));

                builder.Append(string.Format("SN={0} ", LicenseSerialNumber));
                if (IsStartDateSpecified)
                    builder.Append(string.Format("START={0} \\\r\n\t", FLEXDateFromDate(StartDate)));

                builder.Append(string.Format("SIGN=\"{0}\"\r\n", SpaceOutSignature(Signature)));


                return builder.ToString();
            }
        }


        public override string FileName
        {
            get
            {
                return string.Format("{0}_{1}.lic", HostID, fileNameTimeStamp);
            }

        }

        #endregion


    }
}
