using System;

namespace TorvaZa.SolviTo.FTAParseHelper
{
    /// <summary>
    /// One line of a licence file that the parser could not read.
    /// </summary>
    public class LicenseParseError
    {
        public String Error;
        public int LineNum;
        public String Filename;
        public String Line;
    }
}
