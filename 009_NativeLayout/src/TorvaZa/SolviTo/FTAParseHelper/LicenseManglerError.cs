using System;

namespace TorvaZa.SolviTo.FTAParseHelper
{
    /// <summary>
    /// The error that stopped the removal of licence lines and the file it happened in.
    /// </summary>
    public class LicenseManglerError
    {
        public MANGLERERROR Error;
        public String Filename;
    }
}
