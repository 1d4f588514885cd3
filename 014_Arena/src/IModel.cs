/*
 * Declares the COM interface of one model. It covers file actions such as saving, closing and
 * printing, run control such as starting, stepping, pausing, speed changes and a time breakpoint,
 * and importing and exporting modules. Every call is passed to the COM object, and the interface
 * keeps no state of its own.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Arena
{
    [TypeLibType(4160)]
    [DefaultMember("Name")]
    [Guid("8D07D955-CC9C-11CF-ABE1-F1615BB39860")]
    [ComImport]
    public interface IModel
    {
        [DispId(0x60020002)]
        void Save();
        [DispId(0x60020003)]
        void SaveAs([MarshalAs(UnmanagedType.BStr), In] string pathname);
        [DispId(0x60020004)]
        void Close();
        [DispId(0x60020005)]
        void Activate();
        [DispId(0x60020006)]
        void Print();
        [DispId(0x60020007)]
        void PrintOut();
        /// <summary>
        /// When the caller omits goType, it defaults to smGoWait. FastForward uses the same
        /// default.
        /// </summary>
        [DispId(0x6002000B)]
        void Go([In] smGoType goType = smGoType.smGoWait);
        [DispId(0x6002000C)]
        void End();
        [DispId(0x6002000D)]
        void FastForward([In] smGoType goType = smGoType.smGoWait);
        [DispId(0x6002000E)]
        void Step();
        [DispId(0x6002000F)]
        void StartOver();
        [DispId(0x60020010)]
        void Pause();
        [DispId(0x60020011)]
        void DecreaseSpeed();
        [DispId(0x60020012)]
        void IncreaseSpeed();
        [DispId(0x60020013)]
        void ViewResults();
        [DispId(0x60020014)]
        void ViewSIMAN();
        [DispId(0x60020015)]
        void WriteSIMAN();
        [DispId(0x60020016)]
        void Check();
        [DispId(0x60020017)]
        void BreakOnTime([In] double time);
        /// <summary>
        /// All four arguments are BSTR strings and none of them is optional, so callers must pass
        /// each one.
        /// </summary>
        [DispId(0x6002003B)]
        void ImportModules([MarshalAs(UnmanagedType.BStr), In] string specifier, [MarshalAs(UnmanagedType.BStr), In] string location, [MarshalAs(UnmanagedType.BStr), In] string table, [In, MarshalAs(UnmanagedType.BStr)] string extension);
        /// <summary>
        /// Takes the same four strings as ImportModules plus an smExportType value, and every
        /// argument is required.
        /// </summary>
        [DispId(0x6002003C)]
        void ExportModules([MarshalAs(UnmanagedType.BStr), In] string specifier, [MarshalAs(UnmanagedType.BStr), In] string location, [MarshalAs(UnmanagedType.BStr), In] string table, [MarshalAs(UnmanagedType.BStr), In] string extension, [In] smExportType exportType);
        [DispId(0x6002003F)]
        void Show();
        [DispId(0x60020042)]
        void ShowReport([MarshalAs(UnmanagedType.BStr), In] string reportName);
        /// <summary>
        /// Both page bounds are VARIANTs that may be omitted. How an omitted bound is handled is
        /// left to the COM object.
        /// </summary>
        [DispId(0x6002012D)]
        void PrintPages([MarshalAs(UnmanagedType.Struct), Optional, In] object startingPage, [MarshalAs(UnmanagedType.Struct), In, Optional] object endingPage);
    }
}
