/*
 * Subclasses supply the plain-string Trace; the format overload applies String.Format and passes
 * the result to it.
 */
using System;
using System.Diagnostics;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    abstract class TraceBase : ITrace
    {
        public abstract void Trace(string message);

        public void Trace(string format, params object[] parms)
        {
            Trace(String.Format(format, parms));
        }
    }
}
