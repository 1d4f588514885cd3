/*
 * Trace sink whose Trace override discards every message.
 */
namespace TorvaZa.SolviTo.FTActivationBoost
{
    internal class ServiceTracer : TraceBase
    {
        public override void Trace(string message)
        {
        }
    }
}
