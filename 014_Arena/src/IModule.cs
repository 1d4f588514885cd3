/*
 * Declares a COM interface for a module, with UpdateShapes and a Clear call hidden from
 * type-library browsers.
 */
using System;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("37FD9D50-DF3E-11CF-96E5-0020AF6D0CAD")]
    [ComImport]
    public interface IModule
    {
        [DispId(0x60020007)]
        void UpdateShapes();
        [DispId(0x6002000D)]
        [TypeLibFunc(0x40)]
        void Clear();
    }
}
