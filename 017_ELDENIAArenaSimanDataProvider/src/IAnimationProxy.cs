/*
 * Imports a dual COM interface that exposes fourteen read-only tables, with dispatch IDs running
 * in sequence from 0x10000 to 0x1000D. Tables of names arrive as SAFEARRAYs of BSTR and become
 * string[]. The other tables arrive as SAFEARRAYs of VARIANT and become object[].
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// ComImport makes the runtime wrap an existing COM object rather than implement the interface.
    /// FDual allows calls through either the vtable or IDispatch, identified by the Guid.
    /// </summary>
    [ComImport, Guid("2195EFED-413E-49B3-8F43-A91D2CA4313D"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IAnimationProxy
    {
        [DispId(0x10000)]
        string[] PictureTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x10000)] get; }
        [DispId(0x10001)]
        string[] QueueTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x10001)] get; }
        [DispId(0x10002)]
        string[] StorageTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x10002)] get; }
        /// <summary>
        /// Each VARIANT element becomes a boxed object, so callers must cast according to the
        /// element type they receive.
        /// </summary>
        [DispId(0x10003)]
        object[] ResourceTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]  [DispId(0x10003)] get; }
        [DispId(0x10004)]
        string[] StationTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x10004)] get; }
        [DispId(0x10005)]
        string[] IntersectionTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x10005)] get; }
        [DispId(0x10006)]
        object[] NetworkLinkTable { [DispId(0x10006)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x10007)]
        object[] SegmentSetTable { [DispId(0x10007)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x10008)]
        object[] NetworkTable { [DispId(0x10008)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x10009)]
        object[] ConveyorTable { [DispId(0x10009)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x1000A)]
        object[] DistanceSetTable { [DispId(0x1000A)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x1000B)]
        object[] TransporterTable { [DispId(0x1000B)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x1000C)]
        object[] StatusExprTable { [DispId(0x1000C)] [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] get; }
        [DispId(0x1000D)]
        string[] EntityTypeTable { [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]  [DispId(0x1000D)] get; }
    }
}
