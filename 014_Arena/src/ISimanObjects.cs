/*
 * Binds to a hidden COM object whose only member returns an int count for a given listId.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("9CADB0BA-E316-4136-A174-F48B3AA7BF1A")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
	public interface ISimanObjects
	{
		/// <summary>
		/// The SpecialName get_ accessor takes a parameter. C# has no named parameterized
		/// properties, so callers invoke get_Count(listId) as an ordinary method.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1610743809)]
		int get_Count([In()] int listId);
	}

}
