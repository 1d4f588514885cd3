/*
 * Declares the COM interop surface for talking to a COM server: delegate types and dispatch-only
 * interfaces for its notifications, plus wrapper classes for embedded objects, entity pictures and
 * global pictures. Every interface and class here is [ComImport], so the runtime supplies each
 * extern body and sends calls through COM by the declared DispId, not by member order. Each
 * delegate pairs with one interface method through its name suffix, so a managed handler can be
 * written for each notification. All five collection-style classes expose a marshaled enumerator
 * so foreach walks the COM collection, and three of them add Find and Create.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Reflection;

namespace Arena
{
	#region EModelPIInterface

	/// <summary>
	/// ComVisible(false) keeps these delegate types out of what COM sees. Each one takes the
	/// parameter list of the same-named EModelPI method below.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_DocumentOpenEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_DocumentSaveEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunBeginEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunBeginSimulationEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunBeginReplicationEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunEndReplicationEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunEndSimulationEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunEndEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunStepEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunPauseEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunResumeEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunFastForwardEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunRestartEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RunBreakEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_OnKeystrokeEventHandler([In] int keyCode);
	/// <summary>
	/// The delegate declares readBuffer as out where EModelPI.OnFileRead uses ref, so a handler
	/// must assign it on every path before returning. The C# compiler enforces this.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_OnFileReadEventHandler([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems, out double[] readBuffer);
	/// <summary>
	/// writeBuffer is [In] ref, the same as in the interface, so the array is only meant to travel
	/// from caller to handler.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_OnFileWriteEventHandler([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems,[In] ref double[] writeBuffer);
	[ComVisible(false)]
	public delegate void EModelPI_OnFileCloseEventHandler(int filesElementNumber,[MarshalAs(UnmanagedType.BStr)] string fileName);
	[ComVisible(false)]
	public delegate void EModelPI_OnClearStatisticsEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_UserContinuousEquationsEventHandler();
	/// <summary>
	/// pRetVal is out here but ref in the interface, so a handler must always assign a value. The
	/// same applies to UserRule and to the retval and time outputs of the real-time delegates.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_UserFunctionEventHandler(int entityID, int functionID, out double pRetVal);
	[ComVisible(false)]
	public delegate void EModelPI_UserRuleEventHandler(int entityID, int ruleID, out double pRetVal);
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeInitializeEventHandler([In, MarshalAs(UnmanagedType.BStr)] string processName,[In, MarshalAs(UnmanagedType.BStr)] string remoteProcessName, out int retval);
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeSendEventHandler([In, MarshalAs(UnmanagedType.BStr)] string message, out int retval);
	/// <summary>
	/// The received message comes back as an out string that is marshaled as a BSTR. retval is a
	/// separate out value, and the handler must also set it.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeReceiveEventHandler([MarshalAs(UnmanagedType.BStr)] out string message, out int retval);
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeTerminateEventHandler(out int retval);
	/// <summary>
	/// msgType and msgNum are [In, Out] ref, so a handler sees the incoming values and any change
	/// it makes goes back to the caller.
	/// </summary>
	[ComVisible(false)]
	public delegate void EModelPI_SimanErrorEventHandler([In, MarshalAs(UnmanagedType.BStr)] string routineName, [In, Out] ref int msgType, [In, Out] ref int msgNum);
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeInitializeMaxTimeAdvanceEventHandler();
	[ComVisible(false)]
	public delegate void EModelPI_RealTimeGetMaxTimeAdvanceEventHandler(out int time);
	[ComVisible(false)]
	public delegate void EModelPI_OnFileReadAsVariantEventHandler([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems, out object[] readBuffer);
	[ComVisible(false)]
	public delegate void EModelPI_OnFileWriteAsVariantEventHandler([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems,[In] ref object[] writeBuffer);
	/// <summary>
	/// The Guid is the interface IID. InterfaceType(2) is ComInterfaceType.InterfaceIsIDispatch, so
	/// every call is late-bound through IDispatch using the DispId on each member. Those numbers
	/// must match the server's, while reordering the members has no effect.
	/// </summary>
	[ComImport]
	[System.Runtime.InteropServices.GuidAttribute("2620300E-1D20-11D0-B2B5-0020AF6D0CAD")]
	[InterfaceType(2)]
	[TypeLibType(4096)]
	public interface EModelPI
	{
		/// <summary>
		/// The DispIds are grouped and not contiguous, for example 2 and 3, then 10 to 15, then 20
		/// to 25. A member is found only by its number, so never renumber one to fill a gap.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void DocumentOpen();
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void DocumentSave();
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunBegin();
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunBeginSimulation();
		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunBeginReplication();
		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunEndReplication();
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunEndSimulation();
		[DispId(15)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunEnd();
		[DispId(20)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunStep();
		[DispId(21)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunPause();
		[DispId(22)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunResume();
		[DispId(23)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunFastForward();
		[DispId(24)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunRestart();
		[DispId(25)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RunBreak();
		[DispId(30)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnKeystroke([In] int keyCode);
		/// <summary>
		/// readBuffer is a by-ref array, marshaled as a SAFEARRAY by COM interop's default. The
		/// callee can therefore replace it, and the caller sees the new array.
		/// </summary>
		[DispId(35)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnFileRead([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems, ref double[] readBuffer);
		/// <summary>
		/// Putting [In] on a ref parameter limits marshaling to the inbound direction, so changes
		/// the callee makes to writeBuffer are not copied back.
		/// </summary>
		[DispId(36)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnFileWrite([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems,[In] ref double[] writeBuffer);
		[DispId(37)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnFileClose(int filesElementNumber,[MarshalAs(UnmanagedType.BStr)] string fileName);
		[DispId(38)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnClearStatistics();
		/// <summary>
		/// UserFunction and UserRule below return their result through a ref double rather than a
		/// return value. A caller must pass an initialized variable, because ref requires one.
		/// </summary>
		[DispId(39)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UserContinuousEquations();
		[DispId(40)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UserFunction(int entityID, int functionID, ref double pRetVal);
		[DispId(41)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UserRule(int entityID, int ruleID, ref double pRetVal);
		/// <summary>
		/// Each real-time method reports status through the ref int retval instead of a return
		/// value, and RealTimeReceive also hands back the message by ref.
		/// </summary>
		[DispId(50)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeInitialize([In, MarshalAs(UnmanagedType.BStr)] string processName,[In, MarshalAs(UnmanagedType.BStr)] string remoteProcessName, ref int retval);
		[DispId(51)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeSend([In, MarshalAs(UnmanagedType.BStr)] string message, ref int retval);
		[DispId(52)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeReceive([MarshalAs(UnmanagedType.BStr)] ref string message, ref int retval);
		[DispId(53)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeTerminate(ref int retval);
		/// <summary>
		/// SimanError sits at DispId 44 among the 50s. Its place in the declaration list is
		/// irrelevant, because dispatch goes by number.
		/// </summary>
		[DispId(44)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void SimanError([In, MarshalAs(UnmanagedType.BStr)] string routineName, [In, Out] ref int msgType, [In, Out] ref int msgNum);
		[DispId(54)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeInitializeMaxTimeAdvance();
		[DispId(55)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RealTimeGetMaxTimeAdvance(ref int time);
		/// <summary>
		/// The Variant read and write pair mirrors OnFileRead and OnFileWrite, but uses object
		/// arrays, so each element can hold any VARIANT type instead of only doubles.
		/// </summary>
		[DispId(56)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnFileReadAsVariant([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems, ref object[] readBuffer);
		[DispId(57)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnFileWriteAsVariant([In] int filesElementNumber,[In, MarshalAs(UnmanagedType.BStr)] string fileName,[In] int numberOfItems,[In] ref object[] writeBuffer);
	}
	#endregion
	#region EModuleBICInterface
	[ComVisible(false)]
	public delegate void EModuleBIC_ChangedEventHandler();
	/// <summary>
	/// A second dispatch-only interface, like EModelPI. Its single member is reached through DispId
	/// 70.
	/// </summary>
	[ComImport]
	[TypeLibType(4112)]
	[InterfaceType(2)]
	[Guid("26203002-1D20-11D0-B2B5-0020AF6D0CAD")]
	public interface EModuleBIC
	{
		/// <summary>
		/// Changed, and Move and Resize below, carry PreserveSig in addition to InternalCall,
		/// unlike the EModelPI members.
		/// </summary>
		[DispId(70)]
		[MethodImpl(MethodImplOptions.InternalCall|MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
		void Changed();
	}
	#endregion
	#region EShapeBICInterface
	[ComVisible(false)]
	public delegate void EShapeBIC_MoveEventHandler();
	[ComVisible(false)]
	public delegate void EShapeBIC_ResizeEventHandler();
	/// <summary>
	/// Like EModuleBIC, EShapeBIC is dispatch-only. Its two members are distinguished only by
	/// DispIds 60 and 61.
	/// </summary>
	[ComImport]
	[Guid("26203037-1D20-11D0-B2B5-0020AF6D0CAD")]
	[TypeLibType(4112)]
	[InterfaceType(2)]
	public interface EShapeBIC
	{
		[DispId(60)]
		[MethodImpl(MethodImplOptions.InternalCall|MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
		void Move();
		[MethodImpl(MethodImplOptions.InternalCall|MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(61)]
		void Resize();
	}
	#endregion
	#region Embedded
	/// <summary>
	/// The Guid on a [ComImport] class is its CLSID, so "new EmbeddedClass()" asks the runtime to
	/// create the COM object. DefaultMember("Name") makes Name what reflection reports as the
	/// default member for late-bound lookups.
	/// </summary>
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("312DF425-43BF-11D0-BEA4-0020AF0F614B")]
	[TypeLibType(2)]
	[DefaultMember("Name")]
	public class EmbeddedClass : IEmbedded, Embedded
	{
		/// <summary>
		/// When verb is omitted, C# passes 0.
		/// </summary>
		[DispId(1610743812)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Do([In] int verb = 0);
	}

	/// <summary>
	/// Collection wrapper for embedded objects. It implements IEnumerable so foreach can be used
	/// directly on an instance.
	/// </summary>
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("312DF422-43BF-11D0-BEA4-0020AF0F614B")]
	[TypeLibType(2)]
	public class EmbeddedsClass : IEmbeddeds, Embeddeds, System.Collections.IEnumerable
	{
		/// <summary>
		/// An omitted start argument is passed as 1. The returned int comes straight from the
		/// server.
		/// </summary>
		[DispId(1610743812)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// The result is marshaled as an interface pointer and arrives as an Embedded runtime
		/// callable wrapper.
		/// </summary>
		[DispId(1610743813)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Embedded Create([In, MarshalAs(UnmanagedType.BStr)] string embeddedFile, [In] smActiveXType Type, [In] int upperLeftX, [In] int upperLeftY);

		/// <summary>
		/// DispId -4 is the standard DISPID_NEWENUM. TypeLibFunc(1) is FRestricted, which hides the
		/// member from type-library browsers. EnumeratorToEnumVariantMarshaler wraps the server's
		/// IEnumVARIANT as an IEnumerator, and its assembly-qualified name must resolve at run time
		/// for the call to succeed.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(1)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	#endregion
	#region EntityPictureStates
	/// <summary>
	/// Enumeration-only wrapper for entity picture states. It is built the same way as
	/// GlobalPictureStatesClass and differs only in its CLSID.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("0F0CFC0C-02ED-5226-B73A-DCED15614234")]
	[TypeLibType(2)]
	[ComImport]
	public class EntityPictureStatesClass : IEntityPictureStates, EntityPictureStates, System.Collections.IEnumerable
	{
		/// <summary>
		/// Same NEWENUM enumerator pattern as in EmbeddedsClass, so foreach yields the server's
		/// items one by one.
		/// </summary>
		[TypeLibFunc(1)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	#endregion
	#region EntityPictures
	/// <summary>
	/// Collection wrapper for entity pictures. It has the same Find, Create and enumerator shape as
	/// EmbeddedsClass and GlobalPicturesClass.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(2)]
	[Guid("90080A96-17D0-11D0-BE81-0020AF0F614B")]
	[ComImport]
	public class EntityPicturesClass : IEntityPictures, EntityPictures, System.Collections.IEnumerable
	{
		/// <summary>
		/// Same optional start as EmbeddedsClass.Find: when start is omitted, 1 is passed.
		/// </summary>
		[DispId(1610743812)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// Create takes only an x and y position, unlike EmbeddedsClass.Create, which also needs a
		/// file and a type. The result arrives as an entityPicture interface wrapper.
		/// </summary>
		[DispId(1610743813)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern entityPicture Create([In] int x, [In] int y);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[TypeLibFunc(1)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	#endregion
	#region GlobalPicture
	/// <summary>
	/// DefaultMember("shape") names shape as the default member for reflection and late-bound
	/// callers. Only SetPicture and DeletePicture are declared on the class itself.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("90080AAB-17D0-11D0-BE81-0020AF0F614B")]
	[TypeLibType(2)]
	[DefaultMember("shape")]
	[ComImport]
	public class GlobalPictureClass : IGlobalPicture, GlobalPicture
	{
		/// <summary>
		/// SetPicture keys the picture by the State string and passes pictureFile and pictureIndex
		/// through to the server unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610743811)]
		public virtual extern void SetPicture([In, MarshalAs(UnmanagedType.BStr)] string State, [In, MarshalAs(UnmanagedType.BStr)] string pictureFile, [In] int pictureIndex);
		/// <summary>
		/// DeletePicture takes the same State key that SetPicture uses.
		/// </summary>
		[DispId(1610743812)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void DeletePicture([In, MarshalAs(UnmanagedType.BStr)] string State);
	}

	/// <summary>
	/// Enumeration-only wrapper for global picture states. Its CLSID differs from
	/// EntityPictureStatesClass only in one group of digits, so check the Guid carefully when
	/// editing either one.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("0F0CFC0C-02ED-5224-B73A-DCED15614234")]
	[TypeLibType(2)]
	[ComImport]
	public class GlobalPictureStatesClass : IGlobalPictureStates, GlobalPictureStates, System.Collections.IEnumerable
	{
		/// <summary>
		/// Restricted NEWENUM member, marshaled to IEnumerator as in the other collections.
		/// </summary>
		[TypeLibFunc(1)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	#endregion
	#region GlobalPictures
	/// <summary>
	/// Collection wrapper for global pictures. It has the same Find, Create and enumerator shape as
	/// EntityPicturesClass.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(2)]
	[Guid("90080AA8-17D0-11D0-BE81-0020AF0F614B")]
	[ComImport]
	public class GlobalPicturesClass : IGlobalPictures, GlobalPictures, System.Collections.IEnumerable
	{
		/// <summary>
		/// An omitted start argument is passed as 1.
		/// </summary>
		[DispId(1610743812)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

		/// <summary>
		/// Create takes an x and y position and returns a GlobalPicture interface wrapper. Settings
		/// such as SetPicture are then applied to that returned object.
		/// </summary>
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern GlobalPicture Create([In] int x, [In] int y);

		/// <summary>
		/// Lets foreach run directly over a GlobalPicturesClass instance, through the marshaled
		/// IEnumVARIANT.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(1)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
	}
	#endregion
}
