/*
 * Serves as a COM factory and collection for drawing primitives. Each Create method returns the
 * new object as a shape interface, and Find and GetEnumerator search and walk the collection.
 * Fixed-size figures take integer coordinates. Free-form ones take two VARIANTs that hold the x
 * and y values separately. Declaration order fixes the vtable slots.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("A79F55B0-1314-11D0-BE7C-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IShapes : System.Collections.IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// Both the line and the box take the same two integer points, with the first point's x and
		/// y followed by the second point's.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateLine([In()] int firstPointX, [In()] int firstPointY, [In()] int secondPointX, [In()] int secondPointY);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateBox([In()] int firstPointX, [In()] int firstPointY, [In()] int secondPointX, [In()] int secondPointY);

		/// <summary>
		/// xValues and yValues are required VARIANTs. The polygon and Bezier creators take the same
		/// pair.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreatePolyline([In()] [MarshalAs(UnmanagedType.Struct)] object xValues, [In()] [MarshalAs(UnmanagedType.Struct)] object yValues);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreatePolygon([In()] [MarshalAs(UnmanagedType.Struct)] object xValues, [In()] [MarshalAs(UnmanagedType.Struct)] object yValues);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743817)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateBezier([In()] [MarshalAs(UnmanagedType.Struct)] object xValues, [In()] [MarshalAs(UnmanagedType.Struct)] object yValues);

		/// <summary>
		/// Eight ints are passed: a bounding rectangle given by upper-left and lower-right corners,
		/// followed by start and end points. Their order must match the COM signature exactly.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743818)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateArc([In()] int upperLeftX, [In()] int upperLeftY, [In()] int lowerRightX, [In()] int lowerRightY, [In()] int startPointX, [In()] int startPointY, [In()] int endPointX, [In()] int endPointY);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743819)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateEllipse([In()] int upperLeftX, [In()] int upperLeftY, [In()] int lowerRightX, [In()] int lowerRightY);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		[return: MarshalAs(UnmanagedType.Interface)]
		shape CreateText([In()] int bottomLeftX, [In()] int bottomLeftY, [In()] [MarshalAs(UnmanagedType.BStr)] string @string, [In()] [MarshalAs(UnmanagedType.BStr)] string fontName, [In()] int height, [In()] int angle, [In()] bool bold, [In()] bool italic, [In()] bool underline);

		/// <summary>
		/// FHidden only hides the member from type-library browsers. The method can still be called
		/// from C#.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743821)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void Add([In()] [MarshalAs(UnmanagedType.IDispatch)] object shape);

		/// <summary>
		/// The custom marshaler adapts the COM enumerator, so foreach yields the items.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

}
