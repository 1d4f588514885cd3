/*
 * COM-imported dual interface for a submodel. It exposes the application and the parent
 * collection, a shape as its default member, a settable name and description, settable counts of
 * entry and exit points, and two model references: one for its own model and one for the model
 * that contains it.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("shape")]
    [Guid("4FD5A6D5-77D4-11D1-BD04-0020AF0F614B")]
    public interface ISubmodel
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743809)]
        ISubmodels Parent { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// DispId 0 and the DefaultMember("shape") attribute both point at this lowercase shape
        /// member.
        /// </summary>
        [DispId(0)]
        object shape { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743811)]
        string Name { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743813)]
        string Description { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743815)]
        int NumEntryPoints { get; [param: In] set; }

        [DispId(1610743817)]
        int NumExitPoints { get; [param: In] set; }

        [DispId(1610743819)]
        IModel Model { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743820)]
        IModel ContainingModel { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }
}
