/*
 * Declares a COM collection interface that the runtime binds to an existing COM object rather than
 * implementing in managed code: every call goes through interop, text crosses as BSTRs and
 * GetEnumerator lets foreach walk the items. The runtime maps a ComImport interface's methods to
 * vtable slots in declaration order, so members must not be reordered, inserted or removed.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("62CA0BC1-16EB-11D0-BE7F-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ISegments : System.Collections.IEnumerable
	{
		/// <summary>
		/// A caller that omits start gets the DefaultParameterValue of 1 for it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// xVals and yVals cross as VARIANTs and may be left out. Rotate and Flip use the COM
		/// interop default for bool, which is VARIANT_BOOL.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Segment Create([In()] [MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In()] [MarshalAs(UnmanagedType.IDispatch)] object destStation, [In()] bool Rotate, [In()] bool Flip, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object xVals, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object yVals);

		/// <summary>
		/// DispId -4 is the standard DISPID_NEWENUM. The custom marshaler wraps the returned
		/// IEnumVARIANT as a .NET IEnumerator. The new modifier hides IEnumerable.GetEnumerator so
		/// this declaration takes its own slot.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

}
