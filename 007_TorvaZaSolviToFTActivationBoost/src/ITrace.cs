namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Diagnostic message sink of the helper (console in -console mode, discarded as a service).
    /// </summary>
    public interface ITrace
    {
        void Trace(string message);
        void Trace(string format, params object[] parms);
    }
}
