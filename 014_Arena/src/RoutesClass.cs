/*
 * Wraps a COM collection class that can be searched, extended with routes between two station
 * objects and iterated. Every extern call is forwarded by the runtime to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, Guid("719b0612-1580-11d0-be7e-0020af0f614b"), TypeLibType((short)2), ClassInterface(ClassInterfaceType.None)]
	public class RoutesClass : IRoutes, Routes, IEnumerable
	{
		/// <summary>
		/// Leaving out start sends 1, as in the other collection wrappers.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// The two station arguments cross as IDispatch pointers, so each one must be a COM-visible
		/// object. xVals and yVals may be omitted; when supplied, they are marshaled as VARIANTs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern route Create([In][MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In][MarshalAs(UnmanagedType.IDispatch)] object destStation, [In] bool Rotate, [In] bool Flip, [In][Optional][MarshalAs(UnmanagedType.Struct)] object xVals, [In][Optional][MarshalAs(UnmanagedType.Struct)] object yVals);

		/// <summary>
		/// The custom marshaler adapts the COM enumerator so that foreach works over the routes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4), TypeLibFunc((short)1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
