using System;

namespace TorvaZa.SolviTo.FTAParseHelper
{
    /// <summary>
    /// One logical line of a licence file with the fields read from it. The host ID falls back to
    /// the first host ID of the file's SERVER line.
    /// </summary>
    public class LicenseItem
    {
        public enum ParsedLineType
        {
            Invalid,
            Comment,
            WhiteSpace,
            Flexnet,
            Unknown,
            VAL__FORMAT_NO_SERIAL
        }

        public string Serial;
        public string Feature;
        public string ExpiryDate;
        public string Version;
        public string HostID;
        public string VendorDaemon;
        public string Options;
        public string ProductName;
        public string FilePath;
        public string UpgradedVersion;
        public string GetRawLine;
        public string Server1;
        public string Server2;
        public string Server3;
        public string HostID1;
        public string HostID2;
        public string HostID3;
        public string Port1;
        public string Port2;
        public string Port3;
        public string Issuer;
        public string UniqueID;
        public string Components;
        public string StartDate;
        public int BorrowHours;
        public bool IsBorrowOk;
        public int Quantity;
        public bool IsTerminalServerOk;
        public ParsedLineType LineType;

        // first and last physical line (0-based) of the item in its file
        internal int FirstLine;
        internal int LastLine;
        internal string Keyword;
    }
}
