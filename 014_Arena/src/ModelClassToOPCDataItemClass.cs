/*
 * Declares managed wrappers for COM coclasses. Each class is marked ComImport with a fixed Guid,
 * so an instance binds to the registered COM object. Each extern InternalCall method has no
 * managed body: the runtime forwards the call through COM using the DispId and marshaling
 * attributes shown. The collection classes put GetEnumerator at DispId -4 and convert the server's
 * IEnumVARIANT into an IEnumerator. That lets callers use foreach, while strings travel as BSTRs
 * and optional object arguments as VARIANTs.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	[ComImport, Guid("8D07D941-CC9C-11CF-ABE1-F1615BB39860"), DefaultMember("Name"), TypeLibType((short)2), ClassInterface((short)0)]
	public partial class ModelClass : IModel, Model
	{
		#region IModel
		/// <summary>
		/// Like every member in this class, Save has no managed code; the runtime dispatches it to
		/// the COM object, and a failure HRESULT from the server surfaces as a .NET exception
		/// rather than a return value.
		/// </summary>
		[DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Save();
		/// <summary>
		/// pathname is marshaled as a BSTR; a null string reaches the server as a null BSTR with no
		/// managed-side check.
		/// </summary>
		[DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void SaveAs([In, MarshalAs(UnmanagedType.BStr)] string pathname);
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Close();
		[DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Activate();
		[DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Print();
		[DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void PrintOut();
		[DispId(0x6002000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Go([In] smGoType goType = smGoType.smGoWait);
		[DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void End();
		[DispId(0x6002000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void FastForward([In] smGoType goType = smGoType.smGoWait);
		[DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Step();
		[DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void StartOver();
		[DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Pause();
		[DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void DecreaseSpeed();
		[DispId(0x60020012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void IncreaseSpeed();
		[DispId(0x60020013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ViewResults();
		[DispId(0x60020014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ViewSIMAN();
		[DispId(0x60020015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void WriteSIMAN();
		[DispId(0x60020016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Check();
		/// <summary>
		/// time crosses as a plain double with no range check on the managed side; the server alone
		/// decides what values it accepts.
		/// </summary>
		[DispId(0x60020017), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void BreakOnTime([In] double time);
		/// <summary>
		/// All four arguments are required BSTRs passed in declaration order; none has a default,
		/// so callers must supply each one.
		/// </summary>
		[DispId(0x6002003b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ImportModules([In, MarshalAs(UnmanagedType.BStr)] string specifier, [In, MarshalAs(UnmanagedType.BStr)] string location, [In, MarshalAs(UnmanagedType.BStr)] string table, [In, MarshalAs(UnmanagedType.BStr)] string extension);
		/// <summary>
		/// Takes the same four BSTRs as ImportModules, followed by exportType passed by value as an
		/// enum.
		/// </summary>
		[DispId(0x6002003c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ExportModules([In, MarshalAs(UnmanagedType.BStr)] string specifier, [In, MarshalAs(UnmanagedType.BStr)] string location, [In, MarshalAs(UnmanagedType.BStr)] string table, [In, MarshalAs(UnmanagedType.BStr)] string extension, [In] smExportType exportType);
		[DispId(0x6002003f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Show();
		[DispId(0x60020042), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ShowReport([In, MarshalAs(UnmanagedType.BStr)] string reportName);
		/// <summary>
		/// Both bounds are Optional objects marshaled as VARIANT (UnmanagedType.Struct), so a
		/// caller may omit either one. Any managed type compiles here, and the server interprets
		/// whatever VARIANT arrives.
		/// </summary>
		[DispId(0x6002012d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void PrintPages([In, Optional, MarshalAs(UnmanagedType.Struct)] object startingPage, [In, Optional, MarshalAs(UnmanagedType.Struct)] object endingPage);
		#endregion
	}
	
	/// <summary>
	/// ClassInterface 0 means no class interface is generated, so members are reached only through
	/// the listed interfaces. TypeLibType 2 marks the coclass as creatable.
	/// </summary>
	[ComImport, Guid("D2235D8D-E4C7-11CF-96E7-0020AF6D0CAD"), TypeLibType((short)2), ClassInterface((short)0)]
	public class OperandsClass : IOperands, Operands, System.Collections.IEnumerable
	{
		#region IEnumerable
		/// <summary>
		/// DispId -4 is the COM new-enum slot. The custom marshaler wraps the returned IEnumVARIANT
		/// in an IEnumerator, which is what lets foreach walk the collection. TypeLibFunc 0x1 flags
		/// the member as restricted.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion

		#region IOperands
		/// <summary>
		/// start defaults to 1 when omitted; like other optional defaults, that 1 is compiled into
		/// the calling code.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
		#endregion
	}

	/// <summary>
	/// Only enumeration is declared for this collection, so items come back typed as object and
	/// must be cast by the caller.
	/// </summary>
	[ComImport, Guid("418DF152-9AD4-40F1-B0C5-A7FE172F1F9E"), ClassInterface((short)0), TypeLibType((short)2)]
	public class LinePatternsClass : ILinePatterns, LinePatterns, System.Collections.IEnumerable
	{
		#region IEnumerable
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion
	}

	[ComImport, Guid("D2235D83-E4C7-11CF-96E7-0020AF6D0CAD"), TypeLibType((short)2), ClassInterface((short)0)]
	public partial class ModelsClass : IModels, Models, System.Collections.IEnumerable
	{
		#region IEnumerable
		/// <summary>
		/// Same enumerator bridge as the other collections: DispId -4 plus the
		/// IEnumVARIANT-to-IEnumerator marshaler.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion

		#region IModels
		/// <summary>
		/// Same signature and start default as the other Find methods in this file.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
		/// <summary>
		/// MarshalAs Interface makes the returned COM pointer arrive wrapped as a Model reference
		/// rather than as a VARIANT.
		/// </summary>
		[DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual Model Add();
		/// <summary>
		/// Name goes to the server as a BSTR and the opened model comes back through the Model
		/// interface.
		/// </summary>
		[DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual Model Open([In, MarshalAs(UnmanagedType.BStr)] string Name);
		/// <summary>
		/// Takes no arguments and returns nothing, so any failure is seen only as an exception.
		/// </summary>
		[DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Close();
		/// <summary>
		/// TypeLibFunc 0x40 hides this member from type-library browsers. It differs from Open only
		/// by the openType enum passed alongside the name.
		/// </summary>
		[DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x40)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual Model OpenEx([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] smModelsOpenExType openType);
		#endregion
	}
	
	/// <summary>
	/// Exposes enumeration and Find over its items, with the same marshaling as the other
	/// collections.
	/// </summary>
	[ComImport, Guid("D2235D87-E4C7-11CF-96E7-0020AF6D0CAD"), TypeLibType((short)2), ClassInterface((short)0)]
	public class ModuleDefinitionsClass : IModuleDefinitions, ModuleDefinitions, System.Collections.IEnumerable
	{
		#region IEnumerable
		/// <summary>
		/// Same new-enum bridge as above.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion

		#region IModuleDefinitions
		/// <summary>
		/// start defaults to 1 when omitted.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
		#endregion
	}
	
	/// <summary>
	/// Adds Create to the usual enumeration and Find members.
	/// </summary>
	[ComImport, Guid("038FE2F2-21E7-11D0-BE8D-0020AF0F614B"), ClassInterface((short)0), TypeLibType((short)2)]
	public class NamedViewsClass : INamedViews, NamedViews, System.Collections.IEnumerable
	{
		#region IEnumerable
		/// <summary>
		/// Same new-enum bridge as above.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion
		
		#region INamedViews
		/// <summary>
		/// Same Find shape and start default as the other collections.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
		/// <summary>
		/// Name and hotkey are required BSTRs. The four corner coordinates are optional VARIANTs,
		/// so any that are left out are sent to the server as missing values.
		/// </summary>
		[DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual namedView Create([In, MarshalAs(UnmanagedType.BStr)] string Name, [In, MarshalAs(UnmanagedType.BStr)] string hotkey, [In, Optional, MarshalAs(UnmanagedType.Struct)] object upperLeftX, [In, Optional, MarshalAs(UnmanagedType.Struct)] object upperLeftY, [In, Optional, MarshalAs(UnmanagedType.Struct)] object lowerRightX, [In, Optional, MarshalAs(UnmanagedType.Struct)] object lowerRightY);
		#endregion
	}
	
	/// <summary>
	/// Adds Create to enumeration and Find, mirroring NamedViewsClass.
	/// </summary>
	[ComImport, Guid("DD6B8A16-16FC-11D0-BE7F-0020AF0F614B"), TypeLibType((short)2), ClassInterface((short)0)]
	public class NetworkLinksClass : INetworkLinks, NetworkLinks, System.Collections.IEnumerable
	{
		#region IEnumerable
		/// <summary>
		/// Same new-enum bridge as above.
		/// </summary>
		[DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		#endregion

		#region INetworkLinks
		/// <summary>
		/// start defaults to 1 when omitted.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
		/// <summary>
		/// Both intersections are marshaled as IDispatch, so each must be a COM automation object.
		/// Rotate and Flip are plain bools. xVals and yVals are optional VARIANTs that may be
		/// omitted together or separately.
		/// </summary>
		[DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual NetworkLink Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcIntersection, [In, MarshalAs(UnmanagedType.IDispatch)] object destIntersection, [In] bool Rotate, [In] bool Flip, [In, Optional, MarshalAs(UnmanagedType.Struct)] object xVals, [In, Optional, MarshalAs(UnmanagedType.Struct)] object yVals);
		#endregion
	}

	/// <summary>
	/// Declares no enumerator; only the two methods below are bound here.
	/// </summary>
	[ComImport, TypeLibType((short)2), Guid("37FD9D52-DF3E-11CF-96E5-0020AF6D0CAD"), ClassInterface((short)0)]
	public class ModuleClass : IModule, Module
	{
		#region IModule
		/// <summary>
		/// Takes no arguments, so any effect is entirely on the server side.
		/// </summary>
		[DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void UpdateShapes();
		/// <summary>
		/// TypeLibFunc 0x40 hides this member from type-library browsers, but managed callers can
		/// still call it directly.
		/// </summary>
		[DispId(0x6002000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x40)]
		public extern virtual void Clear();
		#endregion
	}
	
	/// <summary>
	/// DefaultMember("Name") makes Name the default member for late-bound and reflection-based
	/// access, as on ModelClass.
	/// </summary>
	[ComImport, Guid("61147FBA-B6E8-406D-BF31-4731323B6572"), ClassInterface((short)0), DefaultMember("Name"), TypeLibType((short)2)]
	public class OPCDataItemClass : IOPCDataItem, OPCDataItem
	{
		#region IOPCDataItem
		/// <summary>
		/// Takes no arguments; after it returns, any later use of this wrapper depends on how the
		/// server treats the removed item.
		/// </summary>
		[DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Delete();
		/// <summary>
		/// Hidden by TypeLibFunc 0x40 like ModuleClass.Clear, yet still callable from managed code.
		/// </summary>
		[DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short)0x40)]
		public extern virtual void Register();
		#endregion
	}
}
