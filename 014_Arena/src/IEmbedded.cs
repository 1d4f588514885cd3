/*
 * Declares a COM interface for one embedded item, whose Do call runs a verb that is 0 when
 * omitted.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Arena
{
    [TypeLibType(4160)]
    [Guid("312DF424-43BF-11D0-BEA4-0020AF0F614B")]
    [DefaultMember("Name")]
    [ComImport]
    public interface IEmbedded
    {
        [DispId(0x60020004)]
        void Do([In] int verb = 0);
    }
}
