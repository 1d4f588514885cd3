using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTAParseHelper
{
    /// <summary>
    /// The licence items of a parse, in file and line order.
    /// </summary>
    public class LicensePile : List<LicenseItem>
    {
    }
}
