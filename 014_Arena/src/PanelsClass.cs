/*
 * Wraps a COM collection class so managed code can search it, attach an item by name and iterate
 * it with foreach. The runtime forwards every extern call to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, TypeLibType((short)2), ClassInterface(ClassInterfaceType.None), Guid("d2235d85-e4c7-11cf-96e7-0020af6d0cad")]
	public class PanelsClass : IPanels, Panels, IEnumerable
	{
		/// <summary>
		/// Leaving out start sends 1. Strings cross as BSTRs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern panel Attach([In][MarshalAs(UnmanagedType.BStr)] string panelName);

		/// <summary>
		/// DispId -4 is the standard COM new-enum member. The custom marshaler turns the returned
		/// IEnumVARIANT into an IEnumerator, which lets foreach walk the panels.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4), TypeLibFunc((short)1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
