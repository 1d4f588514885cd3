/*
 * Binds to a COM collection of status clocks that supports searching, creation and enumeration.
 * Declaration order fixes the vtable slots.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("F44AA17A-18AA-11D0-BE81-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IStatusClocks : System.Collections.IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// All thirteen arguments are positional and required. The rectangle comes first, then two
		/// VARIANT_BOOL flags, a double rate, the start hour, minute and second, and three colors
		/// passed as ints. Swapping any two same-typed ints, for example x2 and y1, still compiles
		/// but sends wrong values.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		statusClock Create([In()] int x1, [In()] int y1, [In()] int x2, [In()] int y2, [In()] bool digital, [In()] bool military, [In()] double unitsPerHour, [In()] int StartHour, [In()] int StartMinute, [In()] int StartSecond, [In()] int BorderColor, [In()] int areaColor, [In()] int fontColor);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

}
