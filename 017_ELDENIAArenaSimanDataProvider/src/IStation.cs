/*
 * COM-imported dual interface for a station. Through it a caller reaches the application and the
 * owning station collection, reads and sets the identifier and color, and gets the shape and the
 * optional parking area.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [Guid("DA6AAEE0-E69F-11CF-BE58-0020AF0F614B")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Shape")]
    public interface IStation
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743809)]
        IStations Parent { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// DispId 0 and DefaultMember("Shape") both make Shape the default member for late-bound
        /// callers.
        /// </summary>
        [DispId(0)]
        object Shape { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743811)]
        IParkingArea ParkingArea { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743812)]
        string Identifier { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743813)]
        bool HasParkingArea { get; }

        [DispId(1610743814)]
        int Color { get; [param: In] set; }
    }
}
