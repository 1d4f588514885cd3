/*
 * Declares managed COM interop classes and the integer enumerations their calls use, so managed
 * code can create these COM objects and call them directly. Each class is marked ComImport with a
 * class GUID, and each extern InternalCall method is run by the runtime against the COM object,
 * not as managed code. The DispId on each method fixes the automation dispatch identifier it binds
 * to. The collection classes follow one pattern: Find takes a search kind, a BSTR text and a start
 * index; Create returns a new item interface built from the arguments; and GetEnumerator feeds
 * foreach. The managed side holds no state of its own, and enum values cross the boundary as their
 * plain numbers.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Arena
{
	// ************************************************************
	// Type : StatusLevelsClass
	// GUID : F44AA17F-18AA-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : IStatusLevels
	// 						Custom Interface     : StatusLevels
	// ************************************************************
	 
	[ComImport]
	[Guid("F44AA17F-18AA-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class StatusLevelsClass : IStatusLevels,StatusLevels,System.Collections.IEnumerable
	{
		/// <summary>
		/// Sends findType and text, as a BSTR, to the COM object and returns its int result
		/// unchanged. start defaults to 1, so Find(kind, text) behaves as Find(kind, text, 1). The
		/// collection classes below repeat this exact signature and DispId.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// Forwards all twelve arguments in order and returns the new item as a COM interface
		/// pointer typed statusLevel. expression goes across as a BSTR and minimum and maximum as
		/// doubles. levelType and levelDirection travel as their enum's integer value. The three
		/// colours are plain ints, so how a colour is packed into an int is left to the caller and
		/// the COM object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern statusLevel Create([In] int x1,[In] int y1,[In] int x2,[In] int y2,[In, MarshalAs(UnmanagedType.BStr)] string expression,[In] smLevelDisplayType levelType,[In] smLevelDirectionType levelDirection,[In] double minimum,[In] double maximum,[In] int emptyColor,[In] int BorderColor,[In] int FillColor);
		/// <summary>
		/// DispId -4 is the standard automation ID for a collection's new-enumerator member, and
		/// TypeLibFunc(1) marks it restricted in the type library. The custom marshaler turns the
		/// IEnumVARIANT the COM object returns into a managed IEnumerator, which is what lets
		/// foreach walk the collection through the IEnumerable this class implements.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : StatusPlotsClass
	// GUID : F44AA187-18AA-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : IStatusPlots
	// 						Custom Interface     : StatusPlots
	// ************************************************************
	 
	[ComImport]
	[Guid("F44AA187-18AA-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class StatusPlotsClass : IStatusPlots,StatusPlots,System.Collections.IEnumerable
	{
		/// <summary>
		/// Same contract as StatusLevelsClass.Find: same DispId and parameters, with start
		/// defaulting to 1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// Unlike the level Create, no expression string is passed. TimeRange is a double, and
		/// FillArea and xlabels are bools, which default COM interop marshals as VARIANT_BOOL.
		/// Border and refresh cross as their enum numbers, so smBorderAxis arrives as 2. The three
		/// colours are plain ints.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern statusPlot Create([In] int x1,[In] int y1,[In] int x2,[In] int y2,[In] double TimeRange,[In] bool FillArea,[In] bool xlabels,[In] smBorderType Border,[In] smRefreshType refresh,[In] int areaColor,[In] int BorderColor,[In] int FillColor);
		/// <summary>
		/// Same enumerator bridge as in StatusLevelsClass: DISPID -4, restricted, converted from
		/// IEnumVARIANT for foreach.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : StatusVariablesClass
	// GUID : F44AA172-18AA-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : IStatusVariables
	// 						Custom Interface     : StatusVariables
	// ************************************************************
	 
	[ComImport]
	[Guid("F44AA172-18AA-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class StatusVariablesClass : IStatusVariables,StatusVariables,System.Collections.IEnumerable
	{
		/// <summary>
		/// Same Find contract as the other collections; start defaults to 1 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// Eleven arguments in this order: the four coordinates, then expression, Format and
		/// fontName as BSTRs, fixedPoint as a bool, and three colours as plain ints. The order
		/// differs from the other Create methods: BorderColor comes before areaColor and fontColor
		/// here. Swapping two int arguments still compiles, so keep them in order.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern StatusVariable Create([In] int x1,[In] int y1,[In] int x2,[In] int y2,[In, MarshalAs(UnmanagedType.BStr)] string expression,[In, MarshalAs(UnmanagedType.BStr)] string Format,[In] bool fixedPoint,[In] int BorderColor,[In] int areaColor,[In] int fontColor,[In, MarshalAs(UnmanagedType.BStr)] string fontName);
		/// <summary>
		/// Enumerator bridge for foreach, as in the other collection classes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : StorageAreasClass
	// GUID : 3A5D094A-1713-11D0-BE7F-0020AF0F614B
	// Class Interfaces:	Automation Interface : IStorageAreas
	// 						Custom Interface     : StorageAreas
	// ************************************************************
	 
	[ComImport]
	[Guid("3A5D094A-1713-11D0-BE7F-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class StorageAreasClass : IStorageAreas,StorageAreas,System.Collections.IEnumerable
	{
		/// <summary>
		/// Same Find contract; start defaults to 1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// xVals and yVals are marked Optional and marshaled as VARIANTs (UnmanagedType.Struct on
		/// an object), so callers may leave them out or pass any object the interop layer can turn
		/// into a VARIANT, such as an array. stgType is a plain int rather than one of this file's
		/// enums, so the compiler does no range check on it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern StorageArea Create([In] int x1,[In] int y1,[In] int x2,[In] int y2,[In] int stgType,[In, Optional, MarshalAs(UnmanagedType.Struct)] object xVals,[In, Optional, MarshalAs(UnmanagedType.Struct)] object yVals);
		/// <summary>
		/// Enumerator bridge for foreach, converted from the COM IEnumVARIANT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : SubmodelsClass
	// GUID : 4FD5A6D4-77D4-11D1-BD04-0020AF0F614B
	// Class Interfaces:	Automation Interface : ISubmodels
	// 						Custom Interface     : Submodels
	// ************************************************************
	 
	[ComImport]
	[Guid("4FD5A6D4-77D4-11D1-BD04-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class SubmodelsClass : ISubmodels,Submodels,System.Collections.IEnumerable
	{
		/// <summary>
		/// Same Find contract; start defaults to 1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// Takes a BSTR Name and a single x, y pair, not the four coordinates that the status and
		/// storage Create methods take, and returns the new item as a Submodel interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Submodel Create([In, MarshalAs(UnmanagedType.BStr)] string Name,[In] int x,[In] int y);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : TransporterPictureStatesClass
	// GUID : 0F0CFC0C-02ED-5222-B73A-DCED15614234
	// Class Interfaces:	Automation Interface : ITransporterPictureStates
	// 						Custom Interface     : TransporterPictureStates
	// ************************************************************
	 
	[ComImport]
	[Guid("0F0CFC0C-02ED-5222-B73A-DCED15614234")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class TransporterPictureStatesClass : ITransporterPictureStates,TransporterPictureStates,System.Collections.IEnumerable
	{
		/// <summary>
		/// Of the collection classes in this file, this one declares neither Find nor Create, only
		/// the restricted DISPID -4 enumerator that foreach uses through IEnumerable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : TransporterPicturesClass
	// GUID : 90080A9F-17D0-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : ITransporterPictures
	// 						Custom Interface     : TransporterPictures
	// ************************************************************
	 
	[ComImport]
	[Guid("90080A9F-17D0-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class TransporterPicturesClass : ITransporterPictures,TransporterPictures,System.Collections.IEnumerable
	{
		/// <summary>
		/// Same Find contract; start defaults to 1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern int Find([In] smFindType findType,[In, MarshalAs(UnmanagedType.BStr)] string text,[In] int start = 1);
		/// <summary>
		/// Needs only an x, y position. Every other property of the new transporterPicture is left
		/// to the COM object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern transporterPicture Create([In] int x,[In] int y);
		/// <summary>
		/// Enumerator bridge for foreach, as in the other collection classes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler,MarshalTypeRef = typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	 
	// ************************************************************
	// Type : VisualizationClass
	// GUID : 84FB0294-6DC8-4FAF-B15F-00F74A96D99D
	// Class Interfaces:	Automation Interface : IVisualization
	// 						Custom Interface     : Visualization
	// ************************************************************
	 
	[ComImport]
	[Guid("84FB0294-6DC8-4FAF-B15F-00F74A96D99D")]
	[TypeLibType(18)]
	[ClassInterface(ClassInterfaceType.None)]
	public class VisualizationClass : IVisualization,Visualization
	{
		/// <summary>
		/// TypeLibType(18) on this class combines FCanCreate (2) and FHidden (16), so unlike the
		/// collections above it is also hidden from type-library browsers. It does not implement
		/// IEnumerable. GetAnimationProxy takes no arguments and returns the COM interface typed
		/// animationProxy.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern animationProxy GetAnimationProxy();
		/// <summary>
		/// Passes moduleDefinition as a COM interface pointer, per MarshalAs Interface, and returns
		/// the resulting interface typed expressionLookups.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern expressionLookups GetExpressionLookups([In, MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);
		/// <summary>
		/// Same argument handling as GetExpressionLookups. The DispIds of this class are not
		/// consecutive, and each must match the COM type, so leave the values as they are.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern expressionReplacements GetExpressionReplacements([In, MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);
		/// <summary>
		/// An array return under default COM marshaling crosses as a SAFEARRAY. Here its VARIANT
		/// elements arrive as objects, so each element's runtime type depends on what the COM
		/// object put in it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		public virtual extern object[] GetCustomExpressions([In, MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);
		/// <summary>
		/// listId goes across as an int, and the string[] result comes back from a SAFEARRAY of
		/// BSTRs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		public virtual extern string[] GetSimanObjects([In] int listId);
		/// <summary>
		/// Same call as GetSimanObjects with a BSTR Name added after listId; the result comes back
		/// the same way.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743817)]
		public virtual extern string[] GetSimanObjectsByName([In] int listId,[In, MarshalAs(UnmanagedType.BStr)] string Name);
	}
	 
	// ************************************************************
	// Type : entityPictureClass
	// GUID : 90080A98-17D0-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : IEntityPicture
	// 						Custom Interface     : entityPicture
	// ************************************************************
	 
	[ComImport]
	[Guid("90080A98-17D0-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("shape")]
	public class entityPictureClass : IEntityPicture,entityPicture
	{
		/// <summary>
		/// DefaultMember("shape") on the class names the default member for late-bound callers.
		/// SetPicture sends State and pictureFile as BSTRs and pictureIndex as an int and returns
		/// nothing. resourcePictureClass declares the same two methods with the same DispIds.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		public virtual extern void SetPicture([In, MarshalAs(UnmanagedType.BStr)] string State,[In, MarshalAs(UnmanagedType.BStr)] string pictureFile,[In] int pictureIndex);
		/// <summary>
		/// Takes only the State string, as a BSTR. A failing HRESULT from the COM side surfaces in
		/// managed code as an exception, since the method is not PreserveSig.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern void DeletePicture([In, MarshalAs(UnmanagedType.BStr)] string State);
	}
	 
	// ************************************************************
	// Type : namedViewClass
	// GUID : 038FE2F5-21E7-11D0-BE8D-0020AF0F614B
	// Class Interfaces:	Automation Interface : INamedView
	// 						Custom Interface     : namedView
	// ************************************************************
	 
	[ComImport]
	[Guid("038FE2F5-21E7-11D0-BE8D-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class namedViewClass : INamedView,namedView
	{
		/// <summary>
		/// Delete, Print and PrintOut take no arguments and return nothing. A failing HRESULT is
		/// turned by the runtime into a managed exception rather than returned.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		public virtual extern void Delete();
		/// <summary>
		/// DispId 1610743822, one below PrintOut, so it binds to a distinct COM method even though
		/// the signatures are identical.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743822)]
		public virtual extern void Print();
		/// <summary>
		/// Same shape as Print but a different dispatch ID, 1610743823. Swapping the two DispIds
		/// would silently swap the COM methods called.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743823)]
		public virtual extern void PrintOut();
	}
	 
	// ************************************************************
	// Type : operandClass
	// GUID : D2235D81-E4C7-11CF-96E7-0020AF6D0CAD
	// Class Interfaces:	Automation Interface : IOperand
	// 						Custom Interface     : operand
	// ************************************************************
	 
	[ComImport]
	[Guid("D2235D81-E4C7-11CF-96E7-0020AF6D0CAD")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Name")]
	public class operandClass : IOperand,operand
	{
		/// <summary>
		/// controlLabels is an out VARIANT converted to an object when the call returns, so its
		/// runtime type depends on what the COM object stored. Check it before casting.
		/// DefaultMember("Name") on the class names the late-bound default member.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		public virtual extern void PickList([MarshalAs(UnmanagedType.Struct)] out object controlLabels);
	}
	 
	// ************************************************************
	// Type : panelClass
	// GUID : 8D07D924-CC9C-11CF-ABE1-F1615BB39860
	// Class Interfaces:	Automation Interface : IPanel
	// 						Custom Interface     : panel
	// ************************************************************
	 
	[ComImport]
	[Guid("8D07D924-CC9C-11CF-ABE1-F1615BB39860")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Name")]
	public class panelClass : IPanel,panel
	{
		/// <summary>
		/// Takes no arguments and returns nothing. As with operandClass, DefaultMember("Name") sets
		/// the late-bound default member.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern void Detach();
	}
	 
	// ************************************************************
	// Type : resourcePictureClass
	// GUID : 90080AA5-17D0-11D0-BE81-0020AF0F614B
	// Class Interfaces:	Automation Interface : IResourcePicture
	// 						Custom Interface     : resourcePicture
	// ************************************************************
	 
	[ComImport]
	[Guid("90080AA5-17D0-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("shape")]
	public class resourcePictureClass : IResourcePicture,resourcePicture
	{
		/// <summary>
		/// Same signature and DispId as entityPictureClass.SetPicture: State and pictureFile as
		/// BSTRs, pictureIndex as an int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		public virtual extern void SetPicture([In, MarshalAs(UnmanagedType.BStr)] string State,[In, MarshalAs(UnmanagedType.BStr)] string pictureFile,[In] int pictureIndex);
		/// <summary>
		/// Takes only the State BSTR, matching entityPictureClass.DeletePicture.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern void DeletePicture([In, MarshalAs(UnmanagedType.BStr)] string State);
	}
	 
	// ************************************************************
	// Type : shapeClass
	// GUID : 0555B171-1549-11D0-BE7E-0020AF0F614B
	// Class Interfaces:	Automation Interface : IShape
	// 						Custom Interface     : shape
	// ************************************************************
	 
	[ComImport]
	[Guid("0555B171-1549-11D0-BE7E-0020AF0F614B")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	public class shapeClass : IShape,shape
	{
		/// <summary>
		/// Takes no arguments. Errors come back as exceptions, converted from the COM HRESULT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		public virtual extern void Edit();
		/// <summary>
		/// handle crosses as the integer value of smHandleType, followed by offsetX and offsetY as
		/// plain ints.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743834)]
		public virtual extern void Resize([In] smHandleType handle,[In] int offsetX,[In] int offsetY);
	}
	 
	// ************************************************************
	// Type : simanObjectClass
	// GUID : EAB2FF35-7A33-4C4F-A20B-87011A2696C1
	// Class Interfaces:	Custom Interface     : simanObject
	// ************************************************************
	 
	[ComImport]
	[Guid("EAB2FF35-7A33-4C4F-A20B-87011A2696C1")]
	[TypeLibType(18)]
	[ClassInterface(ClassInterfaceType.None)]
	public class simanObjectClass : ISimanObject,simanObject
	{
		/// <summary>
		/// TypeLibType(18) again adds FHidden to FCanCreate. The lookup is by Name, sent as a BSTR,
		/// and the value comes back as a BSTR string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetPropertyValueByName([In, MarshalAs(UnmanagedType.BStr)] string Name);
		/// <summary>
		/// Same result as GetPropertyValueByName, but the property is chosen by the int propNum
		/// rather than by name.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetPropertyValue([In] int propNum);
	}
	 
	// ************************************************************
	// Enum : smActiveXType
	// GUID : B2F47646-F718-4531-A594-ABFB1C9ACEFF
	// ************************************************************
	 
	[Guid("B2F47646-F718-4531-A594-ABFB1C9ACEFF")]
	public enum smActiveXType
	{
		/// <summary>
		/// Each enum below crosses the COM boundary as its integer value, so renumbering a member
		/// changes what the COM object receives even though managed code still compiles.
		/// </summary>
		smActiveXEmbedded = 0,
		smActiveXLink = 1,
		smActiveXControl = 2
	}
	 
	// ************************************************************
	// Enum : smAlignType
	// GUID : 50538888-BE65-4C30-8A27-D8AE7C9B2352
	// ************************************************************
	 
	[Guid("50538888-BE65-4C30-8A27-D8AE7C9B2352")]
	public enum smAlignType
	{
		/// <summary>
		/// Values run 0 to 3 in the order top, bottom, left, right. Code that casts a stored int
		/// back to this type depends on that exact mapping.
		/// </summary>
		smAlignTop = 0,
		smAlignBottom = 1,
		smAlignLeft = 2,
		smAlignRight = 3
	}
	 
	// ************************************************************
	// Enum : smArrowheadStyle
	// GUID : F9E6B304-09AF-4733-8CBA-431DFAA4458A
	// ************************************************************
	 
	[Guid("F9E6B304-09AF-4733-8CBA-431DFAA4458A")]
	public enum smArrowheadStyle
	{
		/// <summary>
		/// Starts at 0 with no arrowhead, so default(smArrowheadStyle) is smArrowheadNone.
		/// </summary>
		smArrowheadNone = 0,
		smArrowheadTriangle = 1,
		smArrowheadOpen = 2
	}
	 
	// ************************************************************
	// Enum : smBorderType
	// GUID : 5F5DE7D1-DEB2-4821-BA4C-8D9A0417D6F1
	// ************************************************************
	 
	[Guid("5F5DE7D1-DEB2-4821-BA4C-8D9A0417D6F1")]
	public enum smBorderType
	{
		/// <summary>
		/// StatusPlotsClass.Create takes this type for its Border argument. Passing smBorderAxis
		/// sends the number 2.
		/// </summary>
		smBorderNone = 0,
		smBorderBoundingBox = 1,
		smBorderAxis = 2
	}
	 
	// ************************************************************
	// Enum : smBrushType
	// GUID : FAC48BCA-D438-44A4-BF3E-81F013F44888
	// ************************************************************
	 
	[Guid("FAC48BCA-D438-44A4-BF3E-81F013F44888")]
	public enum smBrushType
	{
		/// <summary>
		/// Dense range 0 to 7, so any int in that range casts to a named member and 8 or above does
		/// not.
		/// </summary>
		smBrushEmpty = 0,
		smBrushSolid = 1,
		smBrushHorizontal = 2,
		smBrushVertical = 3,
		smBrushForwardDiagonal = 4,
		smBrushBackwardDiagonal = 5,
		smBrushCross = 6,
		smBrushDiagonalCross = 7
	}
	 
	// ************************************************************
	// Enum : smClockType
	// GUID : 57596AD0-F4F3-4F87-9722-5B7C6C66060D
	// ************************************************************
	 
	[Guid("57596AD0-F4F3-4F87-9722-5B7C6C66060D")]
	public enum smClockType
	{
		/// <summary>
		/// Two values only: 0 is analog, 1 is digital.
		/// </summary>
		smClockTypeAnalog = 0,
		smClockTypeDigital = 1
	}
	 
	// ************************************************************
	// Enum : smClockUnitType
	// GUID : DED43D6A-AEA3-4A1A-8201-04AF15A0606F
	// ************************************************************
	 
	[Guid("DED43D6A-AEA3-4A1A-8201-04AF15A0606F")]
	public enum smClockUnitType
	{
		/// <summary>
		/// default(smClockUnitType) is 0, which is smClockUnitMinute.
		/// </summary>
		smClockUnitMinute = 0,
		smClockUnitSecond = 1
	}
	 
	// ************************************************************
	// Enum : smControlType
	// GUID : E88A6AF7-9CCA-4D18-99C7-854229CFF404
	// ************************************************************
	 
	[Guid("E88A6AF7-9CCA-4D18-99C7-854229CFF404")]
	public enum smControlType
	{
		/// <summary>
		/// The numbering is not dense: 5, 7 and 8 are skipped. A loop over 0..n or a range check
		/// against the last member therefore accepts unnamed values; casting 5 gives an
		/// smControlType with no name.
		/// </summary>
		smControlTextBox = 0,
		smControlComboBox = 1,
		smControlRadioGroup = 2,
		smControlCheckBox = 3,
		smControlListBox = 4,
		/// <summary>
		/// Jumps from 4 to 6; the next member, smControlDate, then jumps to 9.
		/// </summary>
		smControlRepeatGroup = 6,
		smControlDate = 9,
		smControlTime = 10,
		smControlDateTime = 11,
		smControlFilePicker = 12
	}
	 
	// ************************************************************
	// Enum : smDataItemAccessMode
	// GUID : 8E81330B-A406-40E8-A94D-BC0639B26C45
	// ************************************************************
	 
	[Guid("8E81330B-A406-40E8-A94D-BC0639B26C45")]
	public enum smDataItemAccessMode
	{
		/// <summary>
		/// 0 means both readable and writeable, so default(smDataItemAccessMode) grants both rather
		/// than none.
		/// </summary>
		smDataItemReadWriteable = 0,
		smDataItemReadable = 1,
		smDataItemWriteable = 2
	}
	 
	// ************************************************************
	// Enum : smDataItemType
	// GUID : 3C4F997C-0CB1-456E-BF2F-43539C4385C4
	// ************************************************************
	 
	[Guid("3C4F997C-0CB1-456E-BF2F-43539C4385C4")]
	public enum smDataItemType
	{
		/// <summary>
		/// Dense 0 to 4. smDataItemTypeX below repeats these names and numbers exactly.
		/// </summary>
		smDataItemExpression = 0,
		smDataItemVariable = 1,
		smDataItemConstString = 2,
		smDataItemStringVariable = 3,
		smDataItemParentFolder = 4
	}
	 
	// ************************************************************
	// Enum : smDataItemTypeX
	// ************************************************************
	 
	public enum smDataItemTypeX
	{
		/// <summary>
		/// Carries no Guid, but its names and numbers match smDataItemType member by member. A
		/// numeric cast such as (smDataItemTypeX)smDataItemType.smDataItemVariable gives
		/// smDataItemVariable, which holds only while both lists stay identical.
		/// </summary>
		smDataItemExpression = 0,
		smDataItemVariable = 1,
		smDataItemConstString = 2,
		smDataItemStringVariable = 3,
		smDataItemParentFolder = 4
	}
	 
	// ************************************************************
	// Enum : smDataType
	// GUID : 5E219B91-F1CA-4703-A3BA-669585AD2B02
	// ************************************************************
	 
	[Guid("5E219B91-F1CA-4703-A3BA-669585AD2B02")]
	public enum smDataType
	{
		/// <summary>
		/// Starts at 1, so default(smDataType) is 0, which is no named member. An unassigned field
		/// of this type is neither smReal nor smString.
		/// </summary>
		smReal = 1,
		smString = 2
	}
	 
	// ************************************************************
	// Enum : smDateDisplayType
	// GUID : A8C5EE8B-0048-4A18-A54B-D9C5469EE254
	// ************************************************************
	 
	[Guid("A8C5EE8B-0048-4A18-A54B-D9C5469EE254")]
	public enum smDateDisplayType
	{
		/// <summary>
		/// 0 to 2 in the order text, numeric, calendar; default is smDateDisplayText.
		/// </summary>
		smDateDisplayText = 0,
		smDateDisplayNumeric = 1,
		smDateDisplayCalendar = 2
	}
	 
	// ************************************************************
	// Enum : smDateFormatType
	// GUID : 5F8F30F4-B88C-4F2D-9A69-9C2C887BB407
	// ************************************************************
	 
	[Guid("5F8F30F4-B88C-4F2D-9A69-9C2C887BB407")]
	public enum smDateFormatType
	{
		/// <summary>
		/// 0 is month-day-year and 1 is day-month-year, so a default value reads dates month first.
		/// </summary>
		smDateFormatMonthDayYear = 0,
		smDateFormatDayMonthYear = 1
	}
	 
	// ************************************************************
	// Enum : smDateUnitType
	// GUID : 0C3A91C5-D46E-4333-A67C-55CC2E920982
	// ************************************************************
	 
	[Guid("0C3A91C5-D46E-4333-A67C-55CC2E920982")]
	public enum smDateUnitType
	{
		/// <summary>
		/// Units run from largest to smallest: hour 0, minute 1, second 2.
		/// </summary>
		smDateUnitHour = 0,
		smDateUnitMinute = 1,
		smDateUnitSecond = 2
	}
	 
	// ************************************************************
	// Enum : smDefaultReportDisplayOption
	// GUID : 113E0DA3-6D8E-4557-8C27-AC3DDBE08A04
	// ************************************************************
	 
	[Guid("113E0DA3-6D8E-4557-8C27-AC3DDBE08A04")]
	public enum smDefaultReportDisplayOption
	{
		/// <summary>
		/// 0 is always display, so default(smDefaultReportDisplayOption) shows the report rather
		/// than prompting.
		/// </summary>
		smAlwaysDisplay = 0,
		smNeverDisplay = 1,
		smPromptMe = 2
	}
	 
	// ************************************************************
	// Enum : smDialDirectionType
	// GUID : C8CFEBB6-BD31-4152-96E1-8D27E4D5BA2D
	// ************************************************************
	 
	[Guid("C8CFEBB6-BD31-4152-96E1-8D27E4D5BA2D")]
	public enum smDialDirectionType
	{
		/// <summary>
		/// default(smDialDirectionType) is 0, which is clockwise.
		/// </summary>
		smDialClockwise = 0,
		smDialCounterclockwise = 1
	}
	 
	// ************************************************************
	// Enum : smDrawLayerType
	// GUID : C9DCF12E-1669-4E69-9836-1EF68C739270
	// ************************************************************
	 
	[Guid("C9DCF12E-1669-4E69-9836-1EF68C739270")]
	public enum smDrawLayerType
	{
		/// <summary>
		/// Starts at 1 like smDataType, so a zero value matches neither the visible nor the hidden
		/// layer.
		/// </summary>
		smDrawLayerVisibleLayer = 1,
		smDrawLayerHiddenLayer = 2
	}
	 
	// ************************************************************
	// Enum : smEventFilterOption
	// GUID : AC706038-BFD9-4187-97A2-4D76C3FCDFEB
	// ************************************************************
	 
	[Guid("AC706038-BFD9-4187-97A2-4D76C3FCDFEB")]
	public enum smEventFilterOption
	{
		/// <summary>
		/// Also starts at 1, leaving 0 unnamed. The two members are 1 and 2 with nothing at 0.
		/// </summary>
		smModelTimeUpdate = 1,
		smSetEventMask = 2
	}
}
