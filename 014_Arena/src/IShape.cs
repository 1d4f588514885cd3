/*
 * Binds to a single COM shape object that is not enumerable; Resize takes an smHandleType value
 * plus integer x and y offsets.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("A79F55B2-1314-11D0-BE7C-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IShape
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		void Edit();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743834)]
		void Resize([In()] smHandleType handle, [In()] int offsetX, [In()] int offsetY);
	}

}
