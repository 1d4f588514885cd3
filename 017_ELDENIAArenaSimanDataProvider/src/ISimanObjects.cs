/*
 * COM-imported collection of objects held in numbered lists, where every lookup and every count
 * takes a list id.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("9CADB0BA-E316-4136-A174-F48B3AA7BF1A")]
    public interface ISimanObjects
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// DispId 0 makes this two-argument indexer the default member of the collection.
        /// </summary>
        [DispId(0)]
        ISimanObject this[int listId, int index] { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743809)]
        int Count(int listId);
    }
}
