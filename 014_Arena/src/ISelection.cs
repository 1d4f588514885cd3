/*
 * Exposes a COM selection whose members mostly take no arguments and act on whatever the COM
 * object currently holds as selected. Add puts a shape into it, and the remaining commands then
 * work on that set as a whole. Because slots follow declaration order, the GetEnumerator
 * declaration sitting in the middle is significant.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Arena
{
	[ComImport()]
	[Guid("79253502-1E06-11D0-BE86-0020AF0F614B")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ISelection : System.Collections.IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] [Optional()] [DefaultParameterValue(1)] int start);

		/// <summary>
		/// The shape argument is passed as an IDispatch pointer, so it must be a COM object that
		/// supports IDispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		void Add([In()] [MarshalAs(UnmanagedType.IDispatch)] object shape);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743821)]
		void Cut();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743822)]
		void Copy();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743823)]
		void Duplicate();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743824)]
		void Delete();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743825)]
		void SelectAll();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743826)]
		void DeselectAll();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743827)]
		void Group();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743828)]
		void Ungroup();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743829)]
		void Rotate();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743830)]
		void FlipHorizontal();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743831)]
		void FlipVertical();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743832)]
		void MoveToBottom();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743833)]
		void MoveToTop();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743834)]
		void SnapToGrid();

		/// <summary>
		/// The offsets are plain ints. Negative values are passed through unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743835)]
		void Move([In()] int offsetX, [In()] int offsetY);

		/// <summary>
		/// This sits between Move and Align on purpose. Moving it would shift the vtable slots of
		/// every member after it, and calls would then reach the wrong methods. DispId -4 marks it
		/// as the standard enumerator.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743840)]
		void Align([In()] smAlignType AlignType);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743841)]
		void Distribute([In()] smSpaceType spaceType);

		/// <summary>
		/// Name is sent as a BSTR together with the enum-typed pattern kind.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743849)]
		void SetLinePattern([In()] smLinePatternType Type, [In()] [MarshalAs(UnmanagedType.BStr)] string Name);
	}

}
