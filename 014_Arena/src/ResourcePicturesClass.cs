/*
 * Wraps a COM collection class that can be searched, grown by creating pictures at a position and
 * iterated. The runtime forwards each extern call to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, TypeLibType((short)2), Guid("90080aa6-17d0-11d0-be81-0020af0f614b"), ClassInterface(ClassInterfaceType.None)]
	public class ResourcePicturesClass : IResourcePictures, ResourcePictures, IEnumerable
	{
		/// <summary>
		/// Leaving out start sends 1. The text crosses as a BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// Only the two ints cross to COM. The new item comes back as the resourcePicture
		/// interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern resourcePicture Create([In] int x, [In] int y);

		/// <summary>
		/// DispId -4 marks the new-enum member, which is adapted to IEnumerator for foreach.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4), TypeLibFunc((short)1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
