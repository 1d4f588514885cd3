namespace TorvaZa.SolviTo.FTAParseHelper
{
    /// <summary>
    /// Outcome of removing licence lines from the licence files.
    /// </summary>
    public enum MANGLERERROR
    {
        NoError,
        LicenseOpenError,
        TempOpenError,
        NoItemsError,
        PrematureEOFError,
        WriteError,
        ReadError,
        RenameError,
        CloseError,
        ParserError
    }
}
