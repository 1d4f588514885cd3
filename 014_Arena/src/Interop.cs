/*
 * Declares managed views of a COM automation object model, so that C# code can drive the COM
 * server directly. None of the members has a managed body: each is runtime-implemented, so the
 * runtime marshals the arguments (strings as BSTR, objects as interface pointers or VARIANTs,
 * arrays as SAFEARRAYs) and forwards the call to the COM object identified by the attached Guid.
 * Several collection interfaces share one pattern: Create adds an element and returns its
 * interface, Find searches by text, and GetEnumerator lets foreach walk the items. The other
 * interfaces expose single operations on a view, on a visualization service and on individual
 * elements, and the two classes make two such collections creatable with new. Because the
 * interfaces default to dual, member declaration order fixes the native vtable slot each call
 * uses.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;

namespace Arena
{
    // IStatusHistograms Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("F44AA182-18AA-11D0-BE81-0020AF0F614B")]
    public interface IStatusHistograms : IEnumerable
    {
        /// <summary>
        /// The call is forwarded to the COM object, with text marshalled as a BSTR. When a C#
        /// caller leaves out start, the compiler fills in the declared default of 1, so a search
        /// begins there unless the caller passes another start.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Sixteen arguments are passed by position, so their order and types must match the
        /// server's signature exactly. The returned interface pointer is wrapped as
        /// statusHistogram. Colours travel as plain Int32 values, and smBorderType is sent as its
        /// underlying integer.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        statusHistogram Create([In] Int32 x1, [In] Int32 y1, [In] Int32 x2, [In] Int32 y2, [In][MarshalAs(UnmanagedType.BStr)] string expression, [In()] double minimum, [In()] double maximum, [In()] Int32 numCells, [In()] bool CumulativeLine, [In()] bool ExteriorCells, [In] smBorderType BorderType, [In()] Int32 BarColor, [In()] Int32 BarFrameColor, [In()] Int32 cumulLineColor, [In()] Int32 BorderColor, [In()] Int32 areaColor);

        /// <summary>
        /// DispId -4 is the standard DISPID_NEWENUM, and TypeLibFunc(1) marks the member
        /// restricted. The custom marshaler wraps the returned IEnumVARIANT as an IEnumerator, so
        /// foreach over the collection works, but each item arrives typed as object and must be
        /// cast.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }
    
    // IStatusLevels Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("F44AA17E-18AA-11D0-BE81-0020AF0F614B")]
    public interface IStatusLevels : IEnumerable
    {
        /// <summary>
        /// Same contract as the histogram Find: the search text goes as a BSTR, and start falls
        /// back to 1 when omitted.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Twelve positional arguments are sent; the two display enums are sent as integers, while
        /// minimum and maximum are doubles. A mismatch in the order of these twelve parameters
        /// would hand the server the wrong values without any compile-time error.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        statusLevel Create([In] Int32 x1, [In] Int32 y1, [In] Int32 x2, [In] Int32 y2, [In][MarshalAs(UnmanagedType.BStr)] string expression, [In()] smLevelDisplayType levelType, [In()] smLevelDirectionType levelDirection, [In()] double minimum, [In()] double maximum, [In()] Int32 emptyColor, [In()] Int32 BorderColor, [In()] Int32 FillColor);

        /// <summary>
        /// Enumerates the level collection through DISPID_NEWENUM, with items returned as object.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // IStatusPlot Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("F44AA188-18AA-11D0-BE81-0020AF0F614B")]
    [DefaultMemberAttribute("shape")]
    public interface IStatusPlot
    {
        /// <summary>
        /// Unlike the double bounds taken by the histogram and level Create methods, minimum and
        /// maximum are Int32 here, so fractional bounds must be converted before the call. The
        /// expression is marshalled as a BSTR.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void AddExpression([In][MarshalAs(UnmanagedType.BStr)] string expr, [In()] Int32 minimum, [In()] Int32 maximum, [In()] Int32 numberHistoryPoints, [In()] bool stepped, [In()] Int32 color);
    }

    // IStatusPlots Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("F44AA186-18AA-11D0-BE81-0020AF0F614B")]
    public interface IStatusPlots : IEnumerable
    {
        /// <summary>
        /// Identical Find contract; start defaults to 1.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Takes twelve arguments but no expression string: only the coordinates, a double
        /// TimeRange, two flags, the border and refresh enums and three Int32 colours.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        statusPlot Create([In] Int32 x1, [In] Int32 y1, [In] Int32 x2, [In] Int32 y2, [In()] double TimeRange, [In()] bool FillArea, [In()] bool xlabels, [In] smBorderType Border, [In] smRefreshType refresh, [In()] Int32 areaColor, [In()] Int32 BorderColor, [In()] Int32 FillColor);

        /// <summary>
        /// Standard DISPID_NEWENUM enumerator, adapted to IEnumerator by the custom marshaler.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // IStatusVariables Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("F44AA175-18AA-11D0-BE81-0020AF0F614B")]
    public interface IStatusVariables : IEnumerable
    {
        /// <summary>
        /// Identical Find contract; start defaults to 1.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Eleven positional arguments. Three of them (expression, Format and fontName) are
        /// marshalled as separate BSTRs, and their positions must match the server's signature
        /// exactly.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StatusVariable Create([In] Int32 x1, [In] Int32 y1, [In] Int32 x2, [In] Int32 y2, [In][MarshalAs(UnmanagedType.BStr)] string expression, [In][MarshalAs(UnmanagedType.BStr)] string Format, [In()] bool fixedPoint, [In()] Int32 BorderColor, [In()] Int32 areaColor, [In()] Int32 fontColor, [In][MarshalAs(UnmanagedType.BStr)] string fontName);

        /// <summary>
        /// Enumerates the variable collection via DISPID_NEWENUM; items come back as object.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // IStorageAreas Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("3A5D0949-1713-11D0-BE7F-0020AF0F614B")]
    public interface IStorageAreas : IEnumerable
    {
        /// <summary>
        /// Identical Find contract; start defaults to 1.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// stgType is a raw Int32 rather than an enum. xVals and yVals are sent as VARIANTs and
        /// carry [Optional], so a caller may omit them; C# then passes Type.Missing, which interop
        /// turns into a VARIANT that flags the parameter as not supplied.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StorageArea Create([In] Int32 x1, [In] Int32 y1, [In] Int32 x2, [In] Int32 y2, [In()] Int32 stgType, [In][MarshalAs(UnmanagedType.Struct), Optional] object xVals, [In][MarshalAs(UnmanagedType.Struct), Optional] object yVals);

        /// <summary>
        /// Standard enumerator for the storage area collection.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // ISubmodels Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("4FD5A6D3-77D4-11D1-BD04-0020AF0F614B")]
    public interface ISubmodels : IEnumerable
    {
        /// <summary>
        /// Identical Find contract; start defaults to 1.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// The smallest Create here: a BSTR name and a single x, y position, returning the Submodel
        /// interface.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Submodel Create([In][MarshalAs(UnmanagedType.BStr)] string Name, [In()] Int32 x, [In()] Int32 y);

        /// <summary>
        /// Standard enumerator for the submodel collection.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // ITransporterPicture Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("90080AA0-17D0-11D0-BE81-0020AF0F614B")]
    [DefaultMemberAttribute("shape")]
    public interface ITransporterPicture
    {
        /// <summary>
        /// Three arguments: two BSTR strings followed by an Int32 index, passed in this order to
        /// the COM method.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SetPicture([In][MarshalAs(UnmanagedType.BStr)] string State, [In][MarshalAs(UnmanagedType.BStr)] string pictureFile, [In()] Int32 pictureIndex);
    }

    // ITransporterPictureStates Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("0F0CFC0C-02ED-4222-B73A-DCED15614234")]
    public interface ITransporterPictureStates : IEnumerable
    {
        /// <summary>
        /// The only member of this collection is enumeration; it has no Find or Create, so items
        /// can only be read through foreach.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // ITransporterPictures Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)))]
    [Guid("90080A9E-17D0-11D0-BE81-0020AF0F614B")]
    public interface ITransporterPictures : IEnumerable
    {
        /// <summary>
        /// Identical Find contract; start defaults to 1.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Needs only an x, y position, and the returned pointer is wrapped as transporterPicture.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        transporterPicture Create([In()] Int32 x, [In()] Int32 y);

        /// <summary>
        /// Standard enumerator for the transporter picture collection.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    // IView Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)))]
    [Guid("79253501-1E06-11D0-BE86-0020AF0F614B")]
    public interface IView
    {
        /// <summary>
        /// The Zoom methods take no arguments and return nothing, so whatever the server does shows
        /// only in the view's own state; their consecutive DispIds run from 0x60020003 to
        /// 0x60020008.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomAll();

        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomHome();

        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomSelected();

        [DispId(0x60020006)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomMax();

        [DispId(0x60020007)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomIn();

        [DispId(0x60020008)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomOut();

        /// <summary>
        /// The named view is marshalled as an interface pointer, so it must be a COM object of the
        /// namedView type.
        /// </summary>
        [DispId(0x60020009)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomView([In][MarshalAs(UnmanagedType.Interface)] namedView namedView);

        /// <summary>
        /// The coordinates go upper-left X, upper-left Y, then lower-right X, lower-right Y. Unlike
        /// the Create methods, which name them x1, y1, x2, y2, this order names the corners
        /// explicitly.
        /// </summary>
        [DispId(0x6002000a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZoomRegion([In()] Int32 upperLeftX, [In()] Int32 upperLeftY, [In()] Int32 lowerRightX, [In()] Int32 lowerRightY);

        /// <summary>
        /// shape is marshalled as an IDispatch pointer, so any object passed must be one that
        /// interop can expose through IDispatch. center is a plain flag sent with it.
        /// </summary>
        [DispId(0x6002000b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void PanToObject([In][MarshalAs(UnmanagedType.IDispatch)] object shape, [In] bool center);

        /// <summary>
        /// Takes only a target position; what is pasted is decided on the server side.
        /// </summary>
        [DispId(0x6002000c)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Paste([In()] Int32 x, [In()] Int32 y);

        /// <summary>
        /// The window style is sent as the integer value of smWindowStyleType.
        /// </summary>
        [DispId(0x6002000d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Show([In] smWindowStyleType style);

        /// <summary>
        /// Getter half of an indexed property pair: both accessors share DispId 0x60020028, so they
        /// address the same COM member, read for a given layer.
        /// </summary>
        [DispId(0x60020028)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool get_RunLayer([In] smLayerType layerNum);

        /// <summary>
        /// Setter half: the layer comes first and the new value last, matching the COM convention
        /// that a property put takes its value as the final argument.
        /// </summary>
        [DispId(0x60020028)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void set_RunLayer([In] smLayerType layerNum, [In] bool value);

        /// <summary>
        /// Print and PrintOut are separate COM members with distinct DispIds, and neither takes
        /// arguments.
        /// </summary>
        [DispId(0x6002002d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Print();

        [DispId(0x6002002e)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void PrintOut();

        /// <summary>
        /// The pattern type comes first and the name second. This is a different signature from
        /// LinePatternListClass.SetLinePattern, which takes a name, a file name and an index.
        /// </summary>
        [DispId(0x6002003a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SetLinePattern([In] smLinePatternType Type, [In][MarshalAs(UnmanagedType.BStr)] string Name);
    }

    // IVisualization Interface
    [ComImport]
    [TypeLibType(((short)(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)))]
    [Guid("ABFC8BEC-C5BF-4E01-921D-D89F801D0E50")]
    public interface IVisualization
    {
        /// <summary>
        /// The interface is flagged hidden and non-extensible in the type library attributes. This
        /// method returns an animationProxy interface pointer and takes no input.
        /// </summary>
        [DispId(0x60020000)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        animationProxy GetAnimationProxy();

        /// <summary>
        /// The lookups and the replacements below are both fetched per moduleDefinition, and each
        /// is passed in as an interface pointer.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        expressionLookups GetExpressionLookups([In][MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);

        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        expressionReplacements GetExpressionReplacements([In][MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);

        /// <summary>
        /// The return value has no MarshalAs, so the COM interop default applies: a SAFEARRAY of
        /// VARIANTs becomes an object[] whose elements need casting.
        /// </summary>
        [DispId(0x60020007)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        Object[] GetCustomExpressions([In][MarshalAs(UnmanagedType.Interface)] moduleDefinition moduleDefinition);

        /// <summary>
        /// Returns a SAFEARRAY of BSTRs converted to string[]; listId is a plain Int32 chosen by
        /// the caller.
        /// </summary>
        [DispId(0x60020008)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string[] GetSimanObjects([In] Int32 listId);

        /// <summary>
        /// Same list selection as GetSimanObjects, narrowed by a BSTR name.
        /// </summary>
        [DispId(0x60020009)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string[] GetSimanObjectsByName([In] Int32 listId, [In][MarshalAs(UnmanagedType.BStr)] string Name);
    }

    // Intersections Class
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("930891D2-16E4-11D0-BE7F-0020AF0F614B")]
    public class IntersectionsClass : IIntersections, Intersections, IEnumerable
    {
        /// <summary>
        /// Because the class is ComImport with extern virtual members, creating it with new goes
        /// through COM activation by its Guid, and every call is forwarded to that COM object.
        /// start defaults to 1 as in the interface declarations.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int Find([In] smFindType findType, [In][MarshalAs(UnmanagedType.BStr)] string text, [In]Int32 start = 1);

        /// <summary>
        /// Creates an intersection at a single x, y position and wraps the returned interface
        /// pointer.
        /// </summary>
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern intersection Create([In()] Int32 x, [In()] Int32 y);

        /// <summary>
        /// Gives the class a foreach enumerator over DISPID_NEWENUM, satisfying IEnumerable through
        /// the custom marshaler.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }

    // LinePatternList Class
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("63ED2074-A2EF-4A37-850B-EC724A48344B")]
    public class LinePatternListClass : ILinePatternList, LinePatternList
    {
        /// <summary>
        /// The name is marshalled as a BSTR.
        /// </summary>
        [DispId(0x60020002)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void DeleteLinePattern([In][MarshalAs(UnmanagedType.BStr)] string Name);

        /// <summary>
        /// Takes three arguments: a name, a file name and an Int32 index, in that order.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetLinePattern([In][MarshalAs(UnmanagedType.BStr)] string Name, [In][MarshalAs(UnmanagedType.BStr)] string fileName, [In()] Int32 patternIndex);
    }
}
