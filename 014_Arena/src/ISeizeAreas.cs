/*
 * Binds to a COM collection of the SeizeArea type with search, creation and enumeration through
 * interop. Declaration order fixes the vtable slots, so the members must keep their order.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("90080A91-17D0-11D0-BE81-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ISeizeAreas : System.Collections.IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// Unlike segment creation, both coordinate VARIANTs are required here. resourcePicture
		/// must be a COM object that exposes IDispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		SeizeArea Create([In()] [MarshalAs(UnmanagedType.IDispatch)] object resourcePicture, [In()] int seizeType, [In()] [MarshalAs(UnmanagedType.Struct)] object xVals, [In()] [MarshalAs(UnmanagedType.Struct)] object yVals);

		/// <summary>
		/// The marshaler turns the COM IEnumVARIANT into an IEnumerator, so foreach works over the
		/// collection.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

}
