/*
 * Declares a managed wrapper for a COM class identified by the Guid below. The class has no
 * managed bodies: the runtime forwards each extern member to the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, ClassInterface(ClassInterfaceType.None), Guid("c943e822-a37b-11d2-a38f-008048c5738e"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
	public class PanClass : IPan, Pan
	{
		/// <summary>
		/// Both index arguments are optional, so a call that gives only symbolString sends 0 for
		/// index1 and 0 for index2.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		public virtual extern int SymbolNumber([MarshalAs(UnmanagedType.BStr), In] string symbolString, [In] int index1 = 0, [In] int index2 = 0);

		/// <summary>
		/// The two Guids are passed by reference. The returned IUnknown pointer reaches managed
		/// code as a plain object that the caller must cast.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743817)]
		[return: MarshalAs(UnmanagedType.IUnknown)]
		public virtual extern object SetUserStub([In] int options, [In] ref Guid clsid, [In] ref Guid iid);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		public virtual extern double get_ParamaterR([In] int nParamater);

		/// <summary>
		/// Uses the same DispId as get_ParamaterR, as a COM property's getter and setter do. It
		/// sends the same index plus the new value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		public virtual extern void set_ParamaterR([In] int nParamater, [In] double pValueOut);
	}
}
