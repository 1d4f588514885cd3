/*
 * Declares managed classes that stand for COM objects, so .NET code can create each object with
 * new and call its members. Every method here is extern with InternalCall, so the runtime forwards
 * each call to the COM object and no logic runs in managed code. Most classes pair a Find method,
 * one or more Create factories that return a typed element, and a GetEnumerator that lets foreach
 * walk the items. The selection class adds parameterless commands that act on state kept inside
 * the COM object, and two hidden classes expose a counted list and an add/remove pair. Arguments
 * cross as BSTR strings, IDispatch pointers, VARIANTs or plain integers, as each MarshalAs
 * attribute states.
 */
namespace Arena {
  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("62CA0BC2-16EB-11D0-BE7F-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class SegmentsClass : ISegments, Segments,
      System.Collections.IEnumerable {

    /// <summary>
    /// Passes findType, the text as a BSTR, and start to the COM object, and returns the int it
    /// answers. A caller that omits start passes 1. C# copies default values into each call site at
    /// compile time, so changing this default only reaches callers that are recompiled against the
    /// new declaration.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Passes both station arguments as IDispatch pointers and the two flags as bool, and returns
    /// the new element as an interface pointer typed as Segment. xVals and yVals are marked
    /// Optional and are marshaled as VARIANTs, so callers may leave them out. When they are given,
    /// an array or a single value travels inside the VARIANT without managed conversion.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern Segment Create(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.IDispatch)
        ] object srcStation,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.IDispatch)
        ] object destStation,
        [System.Runtime.InteropServices.In] bool Rotate,
        [System.Runtime.InteropServices.In] bool Flip,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.Optional]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object xVals,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.Optional]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object yVals);

    /// <summary>
    /// DispId -4 is the standard COM ID for a collection's new-enumerator member. The custom
    /// marshaler wraps the returned IEnumVARIANT as an IEnumerator, which is how foreach over a
    /// SegmentsClass instance works through System.Collections.IEnumerable. FRestricted marks the
    /// member as not meant for late-bound script callers, but managed code still calls it directly.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    [System.Runtime.InteropServices.DispId(-4)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("90080A92-17D0-11D0-BE81-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class SeizeAreasClass : ISeizeAreas, SeizeAreas,
      System.Collections.IEnumerable {

    /// <summary>
    /// Has the same signature and DispId as the Find on the other collection classes, so code
    /// written against one collection's Find carries over unchanged. Only the object that answers
    /// differs.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Unlike Segments.Create, xVals and yVals here carry no Optional attribute, so every call must
    /// supply both. They are still marshaled as VARIANTs. resourcePicture goes across as an
    /// IDispatch pointer, and seizeType is a plain int with no enum type to limit its range at
    /// compile time.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern SeizeArea Create(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.IDispatch)
        ] object resourcePicture,
        [System.Runtime.InteropServices.In] int seizeType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object xVals,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object yVals);

    /// <summary>
    /// The DispId and TypeLibFunc attributes are listed in the reverse order from the Segments
    /// enumerator. C# ignores attribute order, so both declarations behave the same way, and the
    /// enumerator is fetched from the COM object again on each call.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.DispId(-4)]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("79253503-1E06-11D0-BE86-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class SelectionClass : ISelection, Selection,
      System.Collections.IEnumerable {

    /// <summary>
    /// Searching the selection uses the same findType, text and start arguments as the other
    /// collections. The int result is returned as the COM object produced it, with no managed check
    /// or translation.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// The shape argument is typed as object and marshaled as an IDispatch pointer. The compiler
    /// therefore does not check what kind of object a caller hands in, and any mismatch shows up
    /// only when the COM object receives it.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743820)]
    public virtual extern void Add(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.IDispatch)
        ] object shape);

    /// <summary>
    /// Cut, Copy, Duplicate and Delete take no arguments and return nothing. They act only on state
    /// held inside the COM object. A failing HRESULT from any of them reaches managed callers as a
    /// COMException, because none of these declarations uses PreserveSig.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743821)]
    public virtual extern void Cut();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743822)]
    public virtual extern void Copy();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743823)]
    public virtual extern void Duplicate();

    /// <summary>
    /// Takes no argument and returns nothing, so the shapes it applies to are whatever the COM
    /// object currently holds in its selection when the call is made.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743824)]
    public virtual extern void Delete();

    /// <summary>
    /// SelectAll and DeselectAll change which items the COM object holds in the selection. Calls
    /// such as Group, Rotate or Move made afterwards therefore see the updated set.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743825)]
    public virtual extern void SelectAll();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743826)]
    public virtual extern void DeselectAll();

    /// <summary>
    /// Group and Ungroup are separate calls with their own DispIds. Nothing in these declarations
    /// pairs them or keeps a record of what was grouped, so any such tracking lives inside the COM
    /// object.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743827)]
    public virtual extern void Group();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743828)]
    public virtual extern void Ungroup();

    /// <summary>
    /// Rotate, FlipHorizontal and FlipVertical pass no angle or axis value. Whatever amount or
    /// direction they apply is decided inside the COM object rather than by the caller.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743829)]
    public virtual extern void Rotate();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743830)]
    public virtual extern void FlipHorizontal();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743831)]
    public virtual extern void FlipVertical();

    /// <summary>
    /// MoveToBottom and MoveToTop take no position argument. The managed side cannot choose an
    /// intermediate layer with these calls.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743832)]
    public virtual extern void MoveToBottom();

    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743833)]
    public virtual extern void MoveToTop();

    /// <summary>
    /// SnapToGrid passes no grid size. Any spacing it uses comes from the COM object's own
    /// settings, not from this call.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743834)]
    public virtual extern void SnapToGrid();

    /// <summary>
    /// offsetX and offsetY are plain ints passed by value with no sign restriction in the
    /// declaration. The call passes offsets, not absolute coordinates; for example, Move(10, -5)
    /// sends 10 and -5 exactly as given.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743835)]
    public virtual extern void Move(
        [System.Runtime.InteropServices.In] int offsetX,
        [System.Runtime.InteropServices.In] int offsetY);

    /// <summary>
    /// Here the enumerator member sits between the editing commands and Align. Its DispId of -4 and
    /// the custom marshaler, not its place in the class, are what connect it to foreach over a
    /// SelectionClass instance.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.DispId(-4)]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();

    /// <summary>
    /// AlignType is a managed enum, and it crosses to COM as its underlying integer value. A value
    /// cast from an int that is outside the enum's members still compiles and is passed through
    /// unchanged.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743840)]
    public virtual extern void Align(
        [System.Runtime.InteropServices.In] smAlignType AlignType);

    /// <summary>
    /// spaceType goes across the same way as the Align argument, as the integer behind the
    /// smSpaceType value, with no managed range check.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743841)]
    public virtual extern void Distribute(
        [System.Runtime.InteropServices.In] smSpaceType spaceType);

    /// <summary>
    /// Sends two arguments: the pattern kind as the integer behind smLinePatternType, and Name
    /// marshaled as a BSTR. The parameter names Type and Name are capitalized here, so
    /// named-argument calls must spell them the same way.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743849)]
    public virtual extern void SetLinePattern(
        [System.Runtime.InteropServices.In] smLinePatternType Type,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string Name);}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("379CDA11-1556-11D0-BE7E-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class ShapesClass : IShapes, Shapes,
      System.Collections.IEnumerable {

    /// <summary>
    /// The shapes collection exposes the same Find signature as the other collections. Its default
    /// start of 1 applies only when a caller leaves that argument out.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Takes the two end points as four separate ints in the order first X, first Y, second X,
    /// second Y. Because all four share one type, swapped arguments still compile and are passed as
    /// given.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern shape CreateLine(
        [System.Runtime.InteropServices.In] int firstPointX,
        [System.Runtime.InteropServices.In] int firstPointY,
        [System.Runtime.InteropServices.In] int secondPointX,
        [System.Runtime.InteropServices.In] int secondPointY);

    /// <summary>
    /// Has the same four-int parameter list as CreateLine and differs only in DispId and name.
    /// Switching a call between the two changes which COM member runs while the argument list stays
    /// valid.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743814)]
    public virtual extern shape CreateBox(
        [System.Runtime.InteropServices.In] int firstPointX,
        [System.Runtime.InteropServices.In] int firstPointY,
        [System.Runtime.InteropServices.In] int secondPointX,
        [System.Runtime.InteropServices.In] int secondPointY);

    /// <summary>
    /// xValues and yValues are marshaled as VARIANTs, so arrays of coordinates travel inside them.
    /// The declaration does not tie the lengths of the two arrays together.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743815)]
    public virtual extern shape CreatePolyline(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object xValues,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object yValues);

    /// <summary>
    /// Has the same VARIANT pair of parameters as CreatePolyline. The coordinate arrays are passed
    /// to the COM object as given, without being copied into a managed structure first.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743816)]
    public virtual extern shape CreatePolygon(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object xValues,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object yValues);

    /// <summary>
    /// Takes the same two VARIANT arguments as CreatePolyline and CreatePolygon. Only the DispId
    /// decides which kind of shape the COM object builds from them.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743817)]
    public virtual extern shape CreateBezier(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object xValues,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.Struct)
        ] object yValues);

    /// <summary>
    /// Takes eight ints in a fixed order: the upper-left and lower-right corners, then the start
    /// point and the end point. A call such as CreateArc(0, 0, 100, 100, 100, 50, 50, 0) sends the
    /// corners first and the two arc points last.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743818)]
    public virtual extern shape CreateArc(
        [System.Runtime.InteropServices.In] int upperLeftX,
        [System.Runtime.InteropServices.In] int upperLeftY,
        [System.Runtime.InteropServices.In] int lowerRightX,
        [System.Runtime.InteropServices.In] int lowerRightY,
        [System.Runtime.InteropServices.In] int startPointX,
        [System.Runtime.InteropServices.In] int startPointY,
        [System.Runtime.InteropServices.In] int endPointX,
        [System.Runtime.InteropServices.In] int endPointY);

    /// <summary>
    /// Uses the same corner order as the first four CreateArc arguments, upper-left then
    /// lower-right, and has no start or end point.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743819)]
    public virtual extern shape CreateEllipse(
        [System.Runtime.InteropServices.In] int upperLeftX,
        [System.Runtime.InteropServices.In] int upperLeftY,
        [System.Runtime.InteropServices.In] int lowerRightX,
        [System.Runtime.InteropServices.In] int lowerRightY);

    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743820)]
    public virtual extern shape CreateText(
        [System.Runtime.InteropServices.In] int bottomLeftX,
        [System.Runtime.InteropServices.In] int bottomLeftY,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string @string,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string fontName,
        [System.Runtime.InteropServices.In] int height,
        [System.Runtime.InteropServices.In] int angle,
        [System.Runtime.InteropServices.In] bool bold,
        [System.Runtime.InteropServices.In] bool italic,
        [System.Runtime.InteropServices.In] bool underline);

    /// <summary>
    /// Marked FHidden, so type-library browsers do not show it. It is still public and callable
    /// from managed code, and its argument is marshaled as an IDispatch pointer like Selection.Add.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743821)]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
    public virtual extern void Add(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.IDispatch)
        ] object shape);

    /// <summary>
    /// Gives ShapesClass foreach support through the same DispId -4 enumerator and the same custom
    /// marshaler as the other collection classes.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.DispId(-4)]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>
  /// Unlike the collection classes, this class does not implement System.Collections.IEnumerable,
  /// so foreach cannot be used on it. Its type flags combine FCanCreate with FHidden, so it can be
  /// created with new but is hidden from type-library browsers.
  /// </summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("FE56763F-F9DD-4B3A-A907-85D876FB8E5B")]
  [System.Runtime.InteropServices.ClassInterfaceAttribute(
      System.Runtime.InteropServices.ClassInterfaceType.None)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate |
      System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
  public class SimanObjectsClass : ISimanObjects, SimanObjects {

    /// <summary>
    /// SpecialName marks this method as a property accessor. Because it takes listId, it reads a
    /// parameterized Count, and C# callers invoke get_Count(listId) as a method call.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.CompilerServices.SpecialName]
    [System.Runtime.InteropServices.DispId(1610743809)]
    public virtual extern int get_Count(
        [System.Runtime.InteropServices.In] int listId);}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("9BB17D21-1580-11D0-BE7E-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class StationsClass : IStations, Stations,
      System.Collections.IEnumerable {

    /// <summary>
    /// Takes the same Find arguments as every other collection here. The returned int comes
    /// straight from the COM object.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Sends one point as two ints and returns the new element as an interface pointer typed as
    /// station. No other placement or style argument is passed.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern station Create(
        [System.Runtime.InteropServices.In] int x,
        [System.Runtime.InteropServices.In] int y);

    /// <summary>
    /// Makes StationsClass usable in foreach. The IEnumVARIANT obtained through DispId -4 is
    /// converted to an IEnumerator by the custom marshaler named here.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    [System.Runtime.InteropServices.DispId(-4)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("F44AA17B-18AA-11D0-BE81-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class StatusClocksClass : IStatusClocks,
      StatusClocks, System.Collections.IEnumerable {

    /// <summary>
    /// StatusClocksClass shares this Find declaration with the other collections, including the
    /// compile-time default of 1 for start.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// The thirteen arguments are positional: the box corners x1, y1, x2, y2, then the digital and
    /// military flags, then unitsPerHour as a double, the start hour, minute and second, and
    /// finally the border, area and font colors as plain ints. Most of these are ints, so a value
    /// placed in the wrong position still compiles.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern statusClock Create(
        [System.Runtime.InteropServices.In] int x1,
        [System.Runtime.InteropServices.In] int y1,
        [System.Runtime.InteropServices.In] int x2,
        [System.Runtime.InteropServices.In] int y2,
        [System.Runtime.InteropServices.In] bool digital,
        [System.Runtime.InteropServices.In] bool military,
        [System.Runtime.InteropServices.In] double unitsPerHour,
        [System.Runtime.InteropServices.In] int StartHour,
        [System.Runtime.InteropServices.In] int StartMinute,
        [System.Runtime.InteropServices.In] int StartSecond,
        [System.Runtime.InteropServices.In] int BorderColor,
        [System.Runtime.InteropServices.In] int areaColor,
        [System.Runtime.InteropServices.In] int fontColor);

    /// <summary>
    /// Provides foreach over StatusClocksClass in the same way as the other collection enumerators.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    [System.Runtime.InteropServices.DispId(-4)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("F44AA177-18AA-11D0-BE81-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class StatusDatesClass : IStatusDates,
      StatusDates, System.Collections.IEnumerable {

    /// <summary>
    /// StatusDatesClass reuses the common Find signature, so findType, text and start mean here
    /// what they mean for the other collections.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Seventeen positional arguments: the box corners, three enum settings for the date display,
    /// format and units, then the start month, day, year, hour, minute and second, then three color
    /// ints, and last fontName as a BSTR. The enums cross as their integer values, and nothing in
    /// the declaration checks that the start date fields form a valid date.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern statusDate Create(
        [System.Runtime.InteropServices.In] int x1,
        [System.Runtime.InteropServices.In] int y1,
        [System.Runtime.InteropServices.In] int x2,
        [System.Runtime.InteropServices.In] int y2,
        [System.Runtime.InteropServices.In] smDateDisplayType dateType,
        [System.Runtime.InteropServices.In] smDateFormatType DateFormat,
        [System.Runtime.InteropServices.In] smDateUnitType dateUnits,
        [System.Runtime.InteropServices.In] int StartMonth,
        [System.Runtime.InteropServices.In] int StartDay,
        [System.Runtime.InteropServices.In] int StartYear,
        [System.Runtime.InteropServices.In] int StartHour,
        [System.Runtime.InteropServices.In] int StartMinute,
        [System.Runtime.InteropServices.In] int StartSecond,
        [System.Runtime.InteropServices.In] int BorderColor,
        [System.Runtime.InteropServices.In] int areaColor,
        [System.Runtime.InteropServices.In] int fontColor,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string fontName);

    /// <summary>
    /// Here the DispId attribute comes before TypeLibFunc. As with the other enumerators, that
    /// order has no effect, and foreach still reaches the COM enumerator through DispId -4.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.DispId(-4)]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("883C3FFF-5317-4CF5-ACA1-D97EB5853F0C")]
  [System.Runtime.InteropServices.ClassInterfaceAttribute(
      System.Runtime.InteropServices.ClassInterfaceType.None)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate |
      System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
  public class StatusExpressionsClass : IStatusExpressions, StatusExpressions {

    /// <summary>
    /// Passes statusExpression as a BSTR and returns the int the COM object reports. The class has
    /// no Find or enumerator, so callers must keep that result if they need it later.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743810)]
    public virtual extern int Add(
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string statusExpression);

    /// <summary>
    /// index is a plain int passed as given. The declaration does not check it against the int
    /// values returned by Add or against any count.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743811)]
    public virtual extern void Remove(
        [System.Runtime.InteropServices.In] int index);}

  /// <summary>The class  implements the coclass  together with the multiple
  /// interface support.</summary>
  [System.Runtime.InteropServices.ComImport()]
  [System.Runtime.InteropServices.GuidAttribute("F44AA183-18AA-11D0-BE81-0020AF0F614B")]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(
      System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
  [
      System.Runtime.InteropServices.ClassInterfaceAttribute(
          System.Runtime.InteropServices.ClassInterfaceType.None)]
  public class StatusHistogramsClass : IStatusHistograms,
      StatusHistograms, System.Collections.IEnumerable {

    /// <summary>
    /// StatusHistogramsClass offers the same Find as the other collections, with start defaulting
    /// to 1 at each call site that leaves it out.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743812)]
    public virtual extern int Find(
        [System.Runtime.InteropServices.In] smFindType findType,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string text,
        [System. Runtime.InteropServices.In]
        int start=1);

    /// <summary>
    /// Sends the box corners, the expression as a BSTR, minimum and maximum as doubles, numCells as
    /// an int, two flags, the border style as the integer behind smBorderType, and five color ints,
    /// all in this order. Nothing on the managed side checks that minimum is below maximum or that
    /// numCells is positive; the values reach the COM object as given.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(
        System.Runtime.InteropServices.UnmanagedType.Interface)]
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [System.Runtime.InteropServices.DispId(1610743813)]
    public virtual extern statusHistogram Create(
        [System.Runtime.InteropServices.In] int x1,
        [System.Runtime.InteropServices.In] int y1,
        [System.Runtime.InteropServices.In] int x2,
        [System.Runtime.InteropServices.In] int y2,
        [System.Runtime.InteropServices.In]
        [System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.BStr)
        ] string expression,
        [System.Runtime.InteropServices.In] double minimum,
        [System.Runtime.InteropServices.In] double maximum,
        [System.Runtime.InteropServices.In] int numCells,
        [System.Runtime.InteropServices.In] bool CumulativeLine,
        [System.Runtime.InteropServices.In] bool ExteriorCells,
        [System.Runtime.InteropServices.In] smBorderType BorderType,
        [System.Runtime.InteropServices.In] int BarColor,
        [System.Runtime.InteropServices.In] int BarFrameColor,
        [System.Runtime.InteropServices.In] int cumulLineColor,
        [System.Runtime.InteropServices.In] int BorderColor,
        [System.Runtime.InteropServices.In] int areaColor);

    /// <summary>
    /// Completes foreach support for StatusHistogramsClass through the same DispId -4 member and
    /// custom marshaler used by every enumerable class in this namespace.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(
        System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices
        .UnmanagedType.CustomMarshaler, MarshalType =
        "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
        )]
    [System.Runtime.InteropServices.TypeLibFunc(
        System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
    [System.Runtime.InteropServices.DispId(-4)]
    public virtual extern System.Collections.IEnumerator GetEnumerator();}
}
