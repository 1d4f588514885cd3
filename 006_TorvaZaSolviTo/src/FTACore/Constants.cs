namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Win32 error codes that the native calls return.
    /// </summary>
    internal static class Constants
    {
        public const int ERROR_SUCCESS = 0;
        public const int ERROR_INVALID_PARAMETER = 87;
        public const int ERROR_BUFFER_OVERFLOW = 111;
    }
}
