/*
 * Binds to a COM collection of status dates. It follows the same find, create and enumerate
 * pattern as the clock collection, and declaration order fixes the vtable slots.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("F44AA176-18AA-11D0-BE81-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IStatusDates : System.Collections.IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// All seventeen arguments are positional and required. Three of them are enums, fontName
		/// is the only BSTR, and the other thirteen are ints covering the rectangle, start date and
		/// time, and colors. Same-typed ints that are swapped still compile but send the wrong
		/// values.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		statusDate Create([In()] int x1, [In()] int y1, [In()] int x2, [In()] int y2, [In()] smDateDisplayType dateType, [In()] smDateFormatType DateFormat, [In()] smDateUnitType dateUnits, [In()] int StartMonth, [In()] int StartDay, [In()] int StartYear, [In()] int StartHour, [In()] int StartMinute, [In()] int StartSecond, [In()] int BorderColor, [In()] int areaColor, [In()] int fontColor, [In()] [MarshalAs(UnmanagedType.BStr)] string fontName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

}
