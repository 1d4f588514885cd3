/*
 * Wraps a COM collection class whose only extra member is its enumerator, so it supports iteration
 * and nothing else.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, ClassInterface(ClassInterfaceType.None), Guid("0f0cfc0c-02ed-5220-b73a-dced15614234"), TypeLibType((short)2)]
	public class ResourcePictureStatesClass : IResourcePictureStates, ResourcePictureStates, IEnumerable
	{
		/// <summary>
		/// The custom marshaler turns the COM enumerator into an IEnumerator for foreach.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4), TypeLibFunc((short)1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
