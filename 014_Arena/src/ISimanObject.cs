/*
 * Binds to a hidden, non-extensible dual COM object that reads a property value and returns it as
 * a BSTR string. GetPropertyValueByName looks the value up by name, and GetPropertyValue looks it
 * up by number.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("F451514C-1CF9-4E9D-ADFA-85AC1CE540CA")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
	public interface ISimanObject
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetPropertyValueByName([In()] [MarshalAs(UnmanagedType.BStr)] string Name);

		/// <summary>
		/// The lookup key here is an int and not a name, but the result comes back as a string in
		/// the same way.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetPropertyValue([In()] int propNum);
	}

}
