using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Reports an exception to the user through the shell's report window.
    /// </summary>
    public static class ExceptionExtensions
    {
        public static void ReportError(this Exception exception)
        {
            CReports.ReportError(exception);
        }
    }
}
