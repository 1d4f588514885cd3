/*
 * Declares managed views of COM interfaces so that managed code can call an external application
 * object, its distance collection and its expression lookup and replacement lists. None of these
 * members has a managed body. The runtime forwards each call to the COM object and converts
 * strings to and from BSTRs and interface pointers to the interfaces declared here. IArenaApp
 * hands out IModels, IModel and IVisualization objects. IDistances yields Distance items and can
 * create them from two station objects, while IDistance exposes its Source and Destination as
 * IStation. The interfaces not marked dispatch-only are called through their vtables, so member
 * declaration order must match the COM type library.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security;
    using System.Windows.Forms;

    /// <summary>
    /// The Guid is the interface ID the runtime asks the COM object for. CoClass lets C# code write
    /// new IArenaApp(), which creates an ArenaObject. DefaultMember marks Name, the DispId 0
    /// property, as what late-bound callers read when they name no member.
    /// </summary>
    [ComImport, CoClass(typeof(ArenaObject)), DefaultMember("Name"), Guid("8D07D922-CC9C-11CF-ABE1-F1615BB39860"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IArenaApp
    {
        [DispId(0x60020000)]
        IArenaApp Application { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020001)]
        IArenaApp Parent { [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0)]
        string Name { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x60020003)]
        string FullName { [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// Panels comes back as a plain object holding an interface pointer, so callers must cast
        /// it or use late binding to reach its members.
        /// </summary>
        [DispId(0x60020004)]
        object Panels { [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Returns the models collection interface declared elsewhere; each read is a call across
        /// COM, not a cached field.
        /// </summary>
        [DispId(0x60020005)]
        IModels Models { [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x60020006)]
        IModel ActiveModel { [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x60020007)]
        int Version { [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// VBE is marshaled as an IDispatch pointer and typed object, so it can only be used
        /// through late binding or a cast.
        /// </summary>
        [DispId(0x60020008)]
        object VBE { [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020009)]
        void Quit();
        [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Activate();
        [DispId(0x6002000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Show([In] smWindowStyleType style);

        /// <summary>
        /// The getter and setter share one DispId, as a COM property get and put pair does. Setting
        /// Visible calls into the COM object; no managed state changes.
        /// </summary>
        [DispId(0x6002000c)]
        bool Visible { [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; }

        [DispId(0x6002000e)]
        smLicenseType LicenseType { [DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void refresh();
        /// <summary>
        /// FHidden only hides this method from type-library browsers; it can still be called like
        /// any other member.
        /// </summary>
        [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void EventFilter([In] smEventFilterOption nOption, [In] int nValue);

        [DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        bool HasFeature([In] int feature);

        /// <summary>
        /// Pan is also hidden and typed as a plain object, so callers need a cast or late binding
        /// to use it.
        /// </summary>
        [DispId(0x60020012)]
        object Pan { [DispId(0x60020012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// The add-in name is passed as a BSTR.
        /// </summary>
        [DispId(0x60020013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void InvokeAddIn([In, MarshalAs(UnmanagedType.BStr)] string AddInName);
        [DispId(0x60020014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetStatusBarText([In, MarshalAs(UnmanagedType.BStr)] string text);

        [DispId(0x60020015)]
        bool HasOptQuestLicense { [DispId(0x60020015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden)] get; }

        [DispId(0x60020016)]
        void OptQuestClosed();
        [DispId(0x60020017)]
        void OptQuestOpened();

        [DispId(0x60020018)]
        IVisualization Visualization { [DispId(0x60020018), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Unlike the Visualization property, this takes the model explicitly and marshals it as an
        /// interface pointer.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x60020019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IVisualization GetVisualization([In, MarshalAs(UnmanagedType.Interface)] IModel Model);
    }

    /// <summary>
    /// Declared dispatch-only, so the runtime calls it through IDispatch::Invoke by DispId rather
    /// than by vtable slot. Member order here does not affect calls, but each DispId must match the
    /// COM side.
    /// </summary>
    [ComImport, Guid("1A931461-CBED-11D2-84FD-00104BDE02F4"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IArenaEvents
    {
        /// <summary>
        /// Both integers are passed by value, and the text arrives as a BSTR that is converted to a
        /// managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020000)]
        void StatusNotification([In] int nType, [In] int nInfo, [In, MarshalAs(UnmanagedType.BStr)] string sText);
    }

    /// <summary>
    /// DefaultMember names Shape, which matches its DispId 0, so a late-bound call that names no
    /// member reads Shape.
    /// </summary>
    [ComImport, Guid("DD6B8A13-16FC-11D0-BE7F-0020AF0F614B"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), DefaultMember("Shape")]
    public interface IDistance
    {
        [DispId(0x60020000)]
        IArenaApp Application { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020001)]
        IDistances Parent { [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Shape is read-only and comes back as an untyped interface pointer, so callers cast it or
        /// use late binding.
        /// </summary>
        [DispId(0)]
        object Shape { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Source and Destination are read-only, and each read returns the station interface
        /// through a COM call.
        /// </summary>
        [DispId(0x60020003)]
        IStation Source { [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020004)]
        IStation Destination { [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Identifier can be read and written; the setter sends the value as a BSTR.
        /// </summary>
        [DispId(0x60020005)]
        string Identifier { [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Color is exchanged as a raw int; this declaration adds no conversion.
        /// </summary>
        [DispId(0x60020006)]
        int Color { [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; }

        [DispId(0x60020007)]
        bool Rotate { [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; }

        [DispId(0x60020008)]
        bool Flip { [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; }
    }

    /// <summary>
    /// Deriving from IEnumerable lets foreach walk the collection, and it gets its enumerator from
    /// the marshaled GetEnumerator below.
    /// </summary>
    [ComImport, Guid("DD6B8A11-16FC-11D0-BE7F-0020AF0F614B"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IDistances : IEnumerable
    {
        [DispId(0x60020000)]
        IArenaApp Application { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020001)]
        IModel Parent { [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020002)]
        int Count { [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// The indexer uses DispId 0, the default member, so late-bound callers can index the
        /// collection directly. It returns the Distance type, not IDistance.
        /// </summary>
        [DispId(0)]
        Distance this[int index] { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// When start is omitted, the call passes 1. findType and text tell the COM object how and
        /// what to search for.
        /// </summary>
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// Both stations are marshaled as IDispatch pointers, so the parameters accept any COM
        /// object. xVals and yVals are optional and marshaled as VARIANTs, so the caller may leave
        /// them out or pass any value a VARIANT can hold.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Distance Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In, MarshalAs(UnmanagedType.IDispatch)] object destStation, [In] bool Rotate, [In] bool Flip, [In, Optional, MarshalAs(UnmanagedType.Struct)] object xVals, [In, Optional, MarshalAs(UnmanagedType.Struct)] object yVals);
        /// <summary>
        /// DispId -4 is the standard enumerator member. The custom marshaler wraps the COM
        /// enumerator as an IEnumerator, and new hides the inherited IEnumerable.GetEnumerator with
        /// this marshaled version. FRestricted keeps the member out of scripting views.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler")]
        new IEnumerator GetEnumerator();
    }

    /// <summary>
    /// FNonExtensible declares that the object will not add dispatch members at run time. All four
    /// properties are read-only.
    /// </summary>
    [ComImport, Guid("F8F996C1-7E86-4529-AF48-FC5F346FFD19"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible)]
    public interface IExpressionLookup
    {
        [DispId(0x60020000)]
        string LabelString { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(0x60020001)]
        int ListNumber { [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x60020002)]
        string SublistName { [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(0x60020003)]
        string OperandName { [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    /// <summary>
    /// This list offers only an indexer and Count, not IEnumerable, so code must loop over indexes
    /// instead of using foreach.
    /// </summary>
    [ComImport, Guid("5477B02E-3009-4601-AAE5-721778014DEB"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible)]
    public interface IExpressionLookups
    {
        /// <summary>
        /// The indexer is the DispId 0 default member; the COM object decides which index values
        /// are valid.
        /// </summary>
        [DispId(0)]
        IExpressionLookup this[int index] { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020000)]
        int Count { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }

    /// <summary>
    /// Each replacement exposes three read-only strings, each converted from a BSTR on every read.
    /// </summary>
    [ComImport, Guid("00EE8DCE-0224-4A38-8D63-4A0DD3AEF226"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible)]
    public interface IExpressionReplacement
    {
        [DispId(0x60020000)]
        string PathString { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(0x60020001)]
        string LabelString { [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(0x60020002)]
        string ExpressionString { [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    /// <summary>
    /// Like IExpressionLookups, this list has only an indexer and Count, so callers iterate by
    /// index.
    /// </summary>
    [ComImport, Guid("4EF00EAA-BBF2-45E8-88F3-AC4EAD1B14AC"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible)]
    public interface IExpressionReplacements
    {
        [DispId(0)]
        IExpressionReplacement this[int index] { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x60020000)]
        int Count { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }
}
