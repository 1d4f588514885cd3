/*
 * Binds to a hidden, non-extensible COM object that is not enumerable. Add passes an expression
 * string as a BSTR and gets back an int, and Remove takes an int index.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("70773AF8-655E-4A33-A96C-83BBA2F3F6D9")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
	public interface IStatusExpressions
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		int Add([In()] [MarshalAs(UnmanagedType.BStr)] string statusExpression);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		void Remove([In()] int index);
	}

}
