/*
 * Wraps a COM collection class that can be searched, extended with new queue items and iterated.
 * Every extern call goes to the COM object through the runtime.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, TypeLibType((short)2), Guid("3a5d0942-1713-11d0-be7f-0020af0f614b"), ClassInterface(ClassInterfaceType.None)]
	public class QueuesClass : IQueues, Queues, IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// The four coordinates and queueType are passed as given. xVals and yVals may be omitted;
		/// when supplied, they cross as COM VARIANTs because of UnmanagedType.Struct. The result
		/// comes back as the queue interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern queue Create([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In] int queueType, [In][Optional][MarshalAs(UnmanagedType.Struct)] object xVals, [In][Optional][MarshalAs(UnmanagedType.Struct)] object yVals);

		/// <summary>
		/// Marshals the COM enumerator as an IEnumerator so that foreach works.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4), TypeLibFunc((short)1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
