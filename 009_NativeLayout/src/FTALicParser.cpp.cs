/*
 * Holds the managed side of a mixed native and managed module. It tracks per-process and
 * per-appdomain startup state, a reference-counted lock, encoded at-exit lists and a GC handle
 * that carries the current load-failure message. It also offers static helpers that read and write
 * native license structures at fixed byte offsets. Initialize counts the domain and then
 * initializes the module; on failure, Cleanup undoes the count and a module load exception is
 * thrown with whatever message the string root holds at that moment. DomainUnload runs once per
 * domain and tears down the default domain when the last domain leaves. Items, file infos,
 * servers, daemons and parser exceptions form singly linked lists through next pointers at fixed
 * offsets, and file infos and servers are shared through plain reference counts.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;

internal unsafe partial class Module1
{
    /// <summary>
    /// Set to 1 by the first DomainUnload in a domain through Interlocked.Exchange, so the teardown
    /// body runs at most once; ResetUninitialized puts it back to 0. FixedAddressValueType keeps
    /// each field of this group at one address, so native code can hold a pointer to it.
    /// </summary>
    [FixedAddressValueType]
    internal static int Uninitialized;
    /// <summary>
    /// Progress of per-appdomain initialization; of the code shown, only
    /// ResetInitializedPerAppDomain writes it, back to NotStarted.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State InitializedPerAppDomain;
    /// <summary>
    /// Cleared by ResetIsDefaultDomain; no other code shown here writes it.
    /// </summary>
    [FixedAddressValueType]
    internal static bool IsDefaultDomain;
    /// <summary>
    /// Progress of native initialization, returned to NotStarted by ResetInitializedNative.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State InitializedNative;
    /// <summary>
    /// DomainUnload does nothing while this is 0, so a domain whose initialization never set it is
    /// not torn down; ResetInitialized clears it.
    /// </summary>
    [FixedAddressValueType]
    internal static int Initialized;
    /// <summary>
    /// Progress of vtable initialization, returned to NotStarted by ResetInitializedVtables.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State InitializedVtables;
    /// <summary>
    /// Progress of per-process initialization, returned to NotStarted by
    /// ResetInitializedPerProcess.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State InitializedPerProcess;
    /// <summary>
    /// Capacity, in entries, of the per-appdomain at-exit list; _initatexit_app_domain sets it to
    /// 32 to match its 128-byte buffer of 4-byte pointers.
    /// </summary>
    [FixedAddressValueType]
    internal static uint __exit_list_size_app_domain;
    /// <summary>
    /// Start of the per-appdomain at-exit list, stored encoded by _encode_pointer, so it must be
    /// decoded with _decode_pointer before it is dereferenced.
    /// </summary>
    [FixedAddressValueType]
    internal static delegate*<void>* __onexitbegin_app_domain;
    /// <summary>
    /// End of the used part of that list, also encoded; it equals the start right after
    /// initialization, which marks the list as empty.
    /// </summary>
    [FixedAddressValueType]
    internal static delegate*<void>* __onexitend_app_domain;
    /// <summary>
    /// GCHandle of the lock object kept as a raw pointer; null means no handle is stored, and
    /// GetLockHandle returns null in that case.
    /// </summary>
    [FixedAddressValueType]
    internal static void* lockHandle;
    /// <summary>
    /// Number of lock references taken by CreateLockObject or AcquireLock and not yet released; the
    /// lock object is deleted when a release brings it to 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int lockReferenceCount;

    /// <summary>
    /// Byte offsets of the 13 CString members of a license item, walked by ItemAssign to empty or
    /// copy each one; a string member missing from this list is left untouched by that assignment.
    /// The order has no effect, since each offset is handled on its own.
    /// </summary>
    private static readonly int[] ItemStringOffsets = { 4, 16, 12, 8, 52, 56, 84, 20, 64, 72, 76, 24, 80 };

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _getFiberPtrId();

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void _amsg_exit(int code);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void __security_init_cookie();

    [DllImport("KERNEL32.dll", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void Sleep(uint milliseconds);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ThrowModuleLoadException(string errorMessage, Exception innerException);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ThrowModuleLoadException(string errorMessage);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void NativeCleanup();

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ThrowNestedModuleLoadException(Exception innerException, Exception nestedException);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void RegisterModuleUninitializer(EventHandler handler);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void _cexit();

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void terminate();

    /// <summary>
    /// Used by both at-exit initializers so the list pointers are stored encoded; code reading
    /// those fields needs _decode_pointer.
    /// </summary>
    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _encode_pointer(void* pointer);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _decode_pointer(void* pointer);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _encoded_null();

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __FrameUnwindFilter(_EXCEPTION_POINTERS* exceptionPointers);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int wcscmp(char* first, char* second);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void _CxxThrowException(void* exceptionObject, _s__ThrowInfo* throwInfo);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void __CxxUnregisterExceptionObject(void* storage, int rethrow);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __CxxQueryExceptionSize();

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __CxxDetectRethrow(void* exceptionPointers);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __CxxRegisterExceptionObject(void* exceptionPointers, void* storage);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __CxxExceptionFilter(void* exceptionPointers, void* type, int adjectives, void* buildObject);

    [DllImport("KERNEL32.dll", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern HINSTANCE__* LoadLibraryA(sbyte* fileName);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void DeleteArray(void* pointer);

    [DllImport("msvcr71.dll", EntryPoint = "?delete@@YAXPAX@Z", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void delete(void* pointer);

    /// <summary>
    /// Thiscall binding: the CString pointer is the object the call acts on. A result of 0 means
    /// equal ignoring case, which is how the daemon, item, host-id and name comparisons here use
    /// it.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int CompareNoCase(ATL.CString* str, sbyte* other);

    /// <summary>
    /// Returns the character buffer of a string. The comparison helpers pass it as the second
    /// argument so that one CString can be compared against another.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern sbyte* GetString(ATL.CSimpleString* str);

    /// <summary>
    /// Assignment of one CString onto another that already exists, so the destination must already
    /// be constructed; ItemAssign depends on this for every listed string member.
    /// </summary>
    [DllImport("msvcr71.dll", EntryPoint = "??4CString@@QAEAAV0@ABV0@@Z", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Assign(ATL.CString* str, ATL.CString* source);

    /// <summary>
    /// Runs the string destructor only; StringScalarDelete pairs it with delete when the memory
    /// must be freed as well.
    /// </summary>
    [DllImport("msvcr71.dll", EntryPoint = "??1CString@@QAE@XZ", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void StringDestroy(ATL.CString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* StringConstruct(ATL.CString* str);

    /// <summary>
    /// Raw allocation of size bytes, used by AllocateObject; no constructor runs, so the caller
    /// constructs in place.
    /// </summary>
    [DllImport("msvcr71.dll", EntryPoint = "?new@@YAPAXI@Z", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* @new(uint size);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int Find(ATL.CString* str, sbyte* sub, int start);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* MakeUpper(ATL.CString* str);

    /// <summary>
    /// The result argument is caller-provided storage that receives the new string and is returned;
    /// the caller owns it and must destroy it later, as with Right and Mid.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Left(ATL.CString* str, ATL.CString* result, int count);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Right(ATL.CString* str, ATL.CString* result, int count);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int Compare(ATL.CString* str, sbyte* other);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern long _mktime64(tm* time);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* StringConstruct(ATL.CString* str, sbyte* value);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int atoi(sbyte* value);

    [DllImport("msvcr71.dll", EntryPoint = "??0CString@@QAE@ABV0@@Z", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* StringConstruct(ATL.CString* str, ATL.CString* source);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern long _time64(long* time);

    /// <summary>
    /// Marshalled as a one-byte bool, matching the native return type.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [return: MarshalAs(UnmanagedType.U1)]
    public static extern bool IsEmpty(ATL.CSimpleString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void Empty(ATL.CSimpleString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int GetLength(ATL.CSimpleString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void AfxThrowMemoryException();

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void AfxThrowOleException(int hr);

    /// <summary>
    /// Removes count characters starting at index; ParserReadPropertyValue uses it to drop a single
    /// leading '='.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int StringDelete(ATL.CString* str, int index, int count);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ReverseFind(ATL.CString* str, sbyte ch);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void Concatenate(ATL.CSimpleString* result, sbyte* first, int firstLength, sbyte* second, int secondLength);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* StringConstruct(ATL.CString* str, ATL.IAtlStringMgr* stringManager);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.IAtlStringMgr* GetManager(ATL.CString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ExceptionDelete(CException* exception);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void WriteTrace(sbyte* message);

    /// <summary>
    /// Sets an element and enlarges the array when index is at or past its size; StringArrayAdd
    /// relies on this to append.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void StringArraySetAtGrow(CStringArray* array, int index, ATL.CString* newElement);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void AfxThrowInvalidArgException();

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CException* ExceptionConstruct(CException* exception);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CRuntimeClass* GetFileExceptionRuntimeClass(CFileException* exception);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ExceptionGetErrorMessage(CException* exception, sbyte* error, uint maxError, uint* helpContext);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FileExceptionGetErrorMessage(CFileException* exception, sbyte* error, uint maxError, uint* helpContext);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ExceptionReportError(CException* exception, uint type, uint messageId);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int CheckPath(sbyte* path);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Assign(ATL.CString* str, sbyte* value);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void StringArrayDestroy(CStringArray* array);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CStringArray* StringArrayConstruct(CStringArray* array);

    /// <summary>
    /// Pointer-array counterpart of StringArraySetAtGrow, used by PtrArrayAdd to append.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void PtrArraySetAtGrow(CPtrArray* array, int index, void* newElement);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void PtrArrayDestroy(CPtrArray* array);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CPtrArray* PtrArrayConstruct(CPtrArray* array);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern sbyte GetAt(ATL.CSimpleString* str, int index);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void SetString(ATL.CSimpleString* str, sbyte* value);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void SetString(ATL.CSimpleString* str, ATL.CSimpleString* value);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* StringConstruct(ATL.CString* str, ATL.CSimpleString* source);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int Find(ATL.CString* str, sbyte ch, int start);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FindOneOf(ATL.CString* str, sbyte* chars);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Trim(ATL.CString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* TrimLeft(ATL.CString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Mid(ATL.CString* str, ATL.CString* result, int first, int count);

    [DllImport("msvcr71.dll", EntryPoint = "?GetDriveTypeA@@YAIPBD@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint GetDriveTypeA(sbyte* rootPath);

    [DllImport("msvcr71.dll", EntryPoint = "strncpy", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern sbyte* strncpy(sbyte* destination, sbyte* source, uint count);

    [DllImport("msvcr71.dll", EntryPoint = "?FindClose@@YAHPAX@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FindClose(void* findHandle);

    [DllImport("msvcr71.dll", EntryPoint = "?FindNextFileA@@YAHPAXPAU_WIN32_FIND_DATAA@@@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FindNextFileA(void* findHandle, _WIN32_FIND_DATAA* findData);

    [DllImport("msvcr71.dll", EntryPoint = "?stricmp@@YAHPBD0@Z", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int stricmp(sbyte* first, sbyte* second);

    [DllImport("msvcr71.dll", EntryPoint = "?FindFirstFileA@@YAPAXPBDPAU_WIN32_FIND_DATAA@@@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* FindFirstFileA(sbyte* fileName, _WIN32_FIND_DATAA* findData);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int Replace(ATL.CString* str, sbyte* oldValue, sbyte* newValue);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int Remove(ATL.CString* str, sbyte ch);

    /// <summary>
    /// start is read and advanced by the call, so repeated calls that share the same variable walk
    /// through successive tokens.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Tokenize(ATL.CString* str, ATL.CString* result, sbyte* tokens, int* start);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* TrimRight(ATL.CString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Assign(ATL.CString* str, char* value);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.IAtlStringMgr* AfxGetStringManager();

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CSimpleString* SimpleStringConstruct(ATL.CSimpleString* str, ATL.IAtlStringMgr* stringManager);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void SimpleStringDestroy(ATL.CSimpleString* str);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ATL.CString* Mid(ATL.CString* str, ATL.CString* result, int first);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ReleaseBuffer(ATL.CSimpleString* str, int newLength);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* memcpy(void* destination, void* source, uint count);

    [DllImport("msvcr71.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void free(void* memory);

    [DllImport("msvcr71.dll", EntryPoint = "?Close@CFile@@UAEXXZ", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FileClose(CFile* file);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint FileRead(CFile* file, void* buffer, uint count);

    [DllImport("msvcr71.dll", EntryPoint = "?memset@@YAPAXPAXHI@Z", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* memset(void* destination, int value, uint count);

    [DllImport("msvcr71.dll", EntryPoint = "?malloc@@YAPAXI@Z", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* malloc(uint size);

    [DllImport("msvcr71.dll", EntryPoint = "?GetLength@CFile@@UBEKXZ", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern ulong FileGetLength(CFile* file);

    /// <summary>
    /// Returns nonzero on success; on failure, details go into error.
    /// </summary>
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FileOpen(CFile* file, sbyte* fileName, uint openFlags, CFileException* error);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FileDestroy(CFile* file);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CFile* FileConstruct(CFile* file);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern sbyte* GetBuffer(ATL.CSimpleString* str);

    [DllImport("msvcr71.dll", EntryPoint = "?Write@CFile@@UAEXPBXI@Z", SetLastError = true, CallingConvention = CallingConvention.ThisCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FileWrite(CFile* file, void* buffer, uint count);

    /// <summary>
    /// Called by CriticalSectionTerm to release the native critical section behind a
    /// CComCriticalSection.
    /// </summary>
    [DllImport("KERNEL32.dll", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void DeleteCriticalSection(_RTL_CRITICAL_SECTION* criticalSection);

    /// <summary>
    /// Used with SysAllocStringByteLen in BstrCopy so that a copy keeps the same byte length as its
    /// source.
    /// </summary>
    [DllImport("msvcr71.dll", EntryPoint = "?SysStringByteLen@@YAIPAG@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint SysStringByteLen(char* bstr);

    [DllImport("msvcr71.dll", EntryPoint = "?SysAllocStringByteLen@@YAPAGPBDI@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern char* SysAllocStringByteLen(sbyte* value, uint length);

    /// <summary>
    /// Wrapped by VariantCopyTo; its HRESULT decides whether VariantInternalCopy throws.
    /// </summary>
    [DllImport("msvcr71.dll", EntryPoint = "?VariantCopy@@YGJPAUtagVARIANT@@PAU1@@Z", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int VariantCopy(tagVARIANT* destination, tagVARIANT* source);

    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.StdCall)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void CombineStrings(sbyte* first, sbyte* second);

    /// <summary>
    /// Any reason value other than uint.MaxValue counts as being inside DllMain.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInDllMain()
    {
        return __native_dllmain_reason != uint.MaxValue;
    }

    /// <summary>
    /// Reason 1 is treated as process attach.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInProcessAttach()
    {
        return __native_dllmain_reason == 1u;
    }

    /// <summary>
    /// Reason 0 is treated as process detach.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInProcessDetach()
    {
        return __native_dllmain_reason == 0u;
    }

    /// <summary>
    /// Same uint.MaxValue sentinel as IsInDllMain, applied to the vcclrit reason.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInVcclrit()
    {
        return __native_vcclrit_reason != uint.MaxValue;
    }

    /// <summary>
    /// Managed code may run outside DllMain or under vcclrit. Inside DllMain it is allowed only for
    /// reasons other than attach (1) and detach (0): reason 2 gives true, while reason 1 gives
    /// false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsSafeForManagedCode()
    {
        if (!IsInDllMain())
            return true;
        if (IsInVcclrit())
            return true;
        return !IsInProcessAttach() && !IsInProcessDetach();
    }

    /// <summary>
    /// Callback shape that takes a cookie and returns 0; it ignores the cookie and does no work.
    /// </summary>
    internal static int DoNothing(void* cookie)
    {
        GC.KeepAlive(int.MaxValue);
        return 0;
    }

    /// <summary>
    /// True when per-process initialization exists but has not run for the default domain. It is
    /// also true when native initialization exists, has not been done for the default domain and
    /// the native startup state is still uninitialized; all three native conditions must hold.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NeedsInitialization()
    {
        return (HasPerProcess() && !DefaultDomainInitializedPerProcess)
            || (HasNative() && !DefaultDomainInitializedNative && __native_startup_state == __enative_startup_state.__uninitialized);
    }

    /// <summary>
    /// Uninitialization is needed only when the default domain has been entered.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NeedsUninitialization()
    {
        return DefaultDomainEntered;
    }

    /// <summary>
    /// Each reset helper returns one flag to its starting value and leaves the others alone, so a
    /// caller restarting initialization must call each one it needs.
    /// </summary>
    internal static void ResetInitialized()
    {
        Initialized = 0;
    }

    internal static void ResetUninitialized()
    {
        Uninitialized = 0;
    }

    internal static void ResetIsDefaultDomain()
    {
        IsDefaultDomain = false;
    }

    internal static void ResetInitializedVtables()
    {
        InitializedVtables = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetInitializedNative()
    {
        InitializedNative = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetInitializedPerProcess()
    {
        InitializedPerProcess = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetInitializedPerAppDomain()
    {
        InitializedPerAppDomain = CrtImplementationDetails.Progress.State.NotStarted;
    }

    /// <summary>
    /// Stores the failure message before the work, so that if InitializeDefaultDomain throws, the
    /// load exception raised by Initialize names this step.
    /// </summary>
    internal static void InitializeDefaultAppDomain(CrtImplementationDetails.LanguageSupport* languageSupport)
    {
        AssignStringRoot((GcRootString*)languageSupport, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        InitializeDefaultDomain();
    }

    /// <summary>
    /// Sets its own failure message, then registers DomainUnload so the module is torn down on
    /// unload events.
    /// </summary>
    [DebuggerStepThrough]
    internal static void InitializeUninitializer(CrtImplementationDetails.LanguageSupport* languageSupport)
    {
        AssignStringRoot((GcRootString*)languageSupport, "The C++ module failed to load during registration for the unload events.\n");
        RegisterModuleUninitializer(new EventHandler(DomainUnload));
    }

    /// <summary>
    /// Runs the per-appdomain exit callbacks; Cleanup calls it before any default-domain teardown.
    /// </summary>
    internal static void UninitializeAppDomain()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// Runs the process exit callbacks and clears the default-domain flags. _cexit runs only when
    /// native startup happened from the class constructor; the startup state is then reset to
    /// uninitialized, so NeedsInitialization can report true again. The cookie is ignored and 0 is
    /// returned.
    /// </summary>
    internal static int UninitializeDefaultDomainCallback(void* cookie)
    {
        _exit_callback();
        DefaultDomainInitializedPerProcess = false;
        if (DefaultDomainInitializedNativeFromCctor)
        {
            _cexit();
            __native_startup_state = __enative_startup_state.__uninitialized;
            DefaultDomainInitializedNativeFromCctor = false;
        }
        DefaultDomainInitializedNative = false;
        return 0;
    }

    /// <summary>
    /// Runs at most once per domain: Initialized must be nonzero, and the Exchange on Uninitialized
    /// lets only the first caller through. The live-domain count drops before this domain's exit
    /// callbacks run, and only the domain that brings it to 0 tears down the default domain. With
    /// two domains, the first unload goes 2 to 1; the second goes 1 to 0 and also uninitializes the
    /// default domain.
    /// </summary>
    [PrePrepareMethod]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static void DomainUnload(object source, EventArgs arguments)
    {
        if (Initialized != 0 && Interlocked.Exchange(ref Uninitialized, 1) == 0)
        {
            bool lastDomain = Interlocked.Decrement(ref AllDomainsCount) == 0;
            _app_exit_callback();
            if (lastDomain)
                UninitializeDefaultDomain();
        }
    }

    /// <summary>
    /// Undoes a failed Initialize with the same decrement-then-uninitialize order as DomainUnload,
    /// but without its once-only guard. Any exception raised here is reported through
    /// ThrowNestedModuleLoadException together with innerException, so the original failure is not
    /// lost.
    /// </summary>
    [DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static void Cleanup(CrtImplementationDetails.LanguageSupport* languageSupport, Exception innerException)
    {
        try
        {
            bool lastDomain = Interlocked.Decrement(ref AllDomainsCount) == 0;
            UninitializeAppDomain();
            if (lastDomain)
                UninitializeDefaultDomain();
        }
        catch (Exception nestedException)
        {
            ThrowNestedModuleLoadException(innerException, nestedException);
        }
        catch
        {
            ThrowNestedModuleLoadException(innerException, null);
        }
    }

    /// <summary>
    /// Sets the generic failure message, counts this domain, then initializes the module; later
    /// steps may overwrite the message to name the step that failed. On any exception, including
    /// non-CLS ones caught by the bare catch, Cleanup runs only if the count was raised. A module
    /// load exception then carries the message current at that moment.
    /// </summary>
    [DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static void Initialize(CrtImplementationDetails.LanguageSupport* languageSupport)
    {
        bool allDomainsCountIncremented = false;
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            AssignStringRoot((GcRootString*)languageSupport, "The C++ module failed to load.\n");
            // With the increment in a finally after an empty try, the increment and the flag are
            // set together inside a constrained region, so no thread abort can land between them;
            // otherwise Cleanup could skip the decrement or lower a count that was never raised.
            RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
            }
            finally
            {
                Interlocked.Increment(ref AllDomainsCount);
                allDomainsCountIncremented = true;
            }
            InitializeModule(languageSupport);
        }
        catch (Exception ex)
        {
            if (allDomainsCountIncremented)
                Cleanup(languageSupport, ex);
            ThrowModuleLoadException(GetStringRootTarget((GcRootString*)languageSupport), ex);
        }
        catch
        {
            if (allDomainsCountIncremented)
                Cleanup(languageSupport, null);
            ThrowModuleLoadException(GetStringRootTarget((GcRootString*)languageSupport), (Exception)null);
        }
    }

    /// <summary>
    /// The language-support block starts with a string root. Constructing it allocates the GC
    /// handle that AssignStringRoot and GetStringRootTarget use, so this must run before
    /// Initialize.
    /// </summary>
    internal static CrtImplementationDetails.LanguageSupport* ConstructLanguageSupport(CrtImplementationDetails.LanguageSupport* languageSupport)
    {
        ConstructStringRoot((GcRootString*)languageSupport);
        return languageSupport;
    }

    /// <summary>
    /// Frees the string root's handle; after this, the block's message can no longer be set or
    /// read.
    /// </summary>
    internal static void DestroyLanguageSupport(CrtImplementationDetails.LanguageSupport* languageSupport)
    {
        DestroyStringRoot((GcRootString*)languageSupport);
    }

    /// <summary>
    /// Allocates a normal GCHandle with a null target and writes it into the root's first
    /// pointer-size slot. The handle keeps later assigned strings alive while only native memory
    /// refers to them.
    /// </summary>
    [DebuggerStepThrough]
    internal static GcRootString* ConstructStringRoot(GcRootString* root)
    {
        IntPtr handle = (IntPtr)GCHandle.Alloc(null);
        *(void**)root = handle.ToPointer();
        return root;
    }

    /// <summary>
    /// Frees the handle and nulls the slot, so this must run once, after the last use of the root.
    /// </summary>
    [DebuggerStepThrough]
    internal static void DestroyStringRoot(GcRootString* root)
    {
        GCHandle handle = (GCHandle)new IntPtr(*(void**)root);
        handle.Free();
        *(void**)root = null;
    }

    /// <summary>
    /// Replaces the handle's target with value and returns the same root; the root must already be
    /// constructed.
    /// </summary>
    [DebuggerStepThrough]
    internal static GcRootString* AssignStringRoot(GcRootString* root, string value)
    {
        GCHandle handle = (GCHandle)new IntPtr(*(void**)root);
        handle.Target = value;
        return root;
    }

    /// <summary>
    /// Reads the current message; it is null until AssignStringRoot has stored one.
    /// </summary>
    internal static string GetStringRootTarget(GcRootString* root)
    {
        GCHandle handle = (GCHandle)new IntPtr(*(void**)root);
        return (string)handle.Target;
    }

    /// <summary>
    /// Returns the lock's GCHandle boxed as a ValueType, or null when no handle pointer is stored,
    /// so callers can tell the two cases apart.
    /// </summary>
    [DebuggerStepThrough]
    internal static ValueType GetLockHandle()
    {
        if (lockHandle != null)
            return GCHandle.FromIntPtr(new IntPtr(lockHandle));
        return null;
    }

    /// <summary>
    /// Clears the stored handle pointer and records value as the lock object; the reference count
    /// is left as it is.
    /// </summary>
    [DebuggerStepThrough]
    internal static void SetLockObject(object value)
    {
        lockHandle = null;
        StoreLockObject(value);
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool HasLockObject()
    {
        return GetLockObject() != null;
    }

    /// <summary>
    /// Creates the lock object only on first use and resets the count to 0 at that point, so every
    /// call, first or later, leaves the count one higher. The first call leaves 1 and the second
    /// leaves 2.
    /// </summary>
    [DebuggerStepThrough]
    internal static void CreateLockObject()
    {
        if (!HasLockObject())
        {
            object lockObject = new object();
            lockHandle = null;
            StoreLockObject(lockObject);
            lockReferenceCount = 0;
        }
        lockReferenceCount = lockReferenceCount + 1;
    }

    /// <summary>
    /// Deletes the lock object when the count reaches 0, so each create must be matched by exactly
    /// one release.
    /// </summary>
    [DebuggerStepThrough]
    internal static void ReleaseLockObject()
    {
        lockReferenceCount = lockReferenceCount - 1;
        if (lockReferenceCount == 0)
            DeleteLockObject();
    }

    /// <summary>
    /// Assumes a lock object exists; Monitor.Enter throws on a null object. Pair it with ExitLock
    /// on the same thread.
    /// </summary>
    [DebuggerStepThrough]
    internal static void EnterLock()
    {
        Monitor.Enter(GetLockObject());
    }

    [DebuggerStepThrough]
    internal static void ExitLock()
    {
        Monitor.Exit(GetLockObject());
    }

    /// <summary>
    /// Enters only when a lock object exists and reports whether it did; a true result should be
    /// matched by TryExitLock.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryEnterLock()
    {
        bool result = false;
        if (HasLockObject())
        {
            Monitor.Enter(GetLockObject());
            result = true;
        }
        return result;
    }

    /// <summary>
    /// Exits only when a lock object exists; it must follow a successful TryEnterLock or EnterLock
    /// on the same thread.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryExitLock()
    {
        bool result = false;
        if (HasLockObject())
        {
            Monitor.Exit(GetLockObject());
            result = true;
        }
        return result;
    }

    /// <summary>
    /// Takes a lock reference, creating the object if needed, and reports whether one now exists;
    /// the monitor itself is not entered.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool AcquireLock()
    {
        CreateLockObject();
        return HasLockObject();
    }

    /// <summary>
    /// Same effect as ReleaseLockObject: drops one reference and deletes the lock object at 0.
    /// </summary>
    [DebuggerStepThrough]
    internal static void ReleaseLock()
    {
        lockReferenceCount = lockReferenceCount - 1;
        if (lockReferenceCount == 0)
            DeleteLockObject();
    }

    /// <summary>
    /// Takes a lock reference and allocates 128 bytes, room for 32 entries of 4-byte pointers to
    /// match the size of 32. Start and end are stored encoded and equal, meaning an empty list.
    /// Returns 1 on success, or 0 with the list fields unchanged when no lock object is available.
    /// </summary>
    [DebuggerStepThrough]
    internal static int _initatexit_m()
    {
        int success = 0;
        if (AcquireLock())
        {
            IntPtr buffer = Marshal.AllocHGlobal(128);
            __onexitbegin_m = (delegate*<void>*)_encode_pointer(buffer.ToPointer());
            __onexitend_m = __onexitbegin_m;
            __exit_list_size = 32u;
            success = 1;
        }
        return success;
    }

    /// <summary>
    /// Same list setup as _initatexit_m for the per-appdomain fields, but it returns 1 whether or
    /// not the lock was obtained.
    /// </summary>
    [DebuggerStepThrough]
    internal static int _initatexit_app_domain()
    {
        if (AcquireLock())
        {
            IntPtr buffer = Marshal.AllocHGlobal(128);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(buffer.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32u;
        }
        return 1;
    }

    /// <summary>
    /// Reaches this module through a type defined in it, so the handle can resolve tokens from this
    /// module's metadata.
    /// </summary>
    [DebuggerStepThrough]
    internal static ModuleHandle GetCurrentModuleHandle()
    {
        return typeof(CrtImplementationDetails.ThisModule).Module.ModuleHandle;
    }

    /// <summary>
    /// The argument carries a metadata method token rather than an address. Its value is cast to
    /// int, resolved against this module, and the resolved method's native entry point is returned
    /// as a function pointer.
    /// </summary>
    [DebuggerStepThrough]
    internal static delegate*<void*> GetFunctionPointer(delegate*<void*> methodToken)
    {
        ModuleHandle module = GetCurrentModuleHandle();
        RuntimeMethodHandle method = module.ResolveMethodHandle((int)(void*)methodToken);
        IntPtr pointer = method.GetFunctionPointer();
        return (delegate*<void*>)pointer.ToPointer();
    }

    /// <summary>
    /// Daemons match when name, daemon path and option path are equal ignoring case and the ports
    /// are equal; checking stops at the first difference. 'abc' and 'ABC' with equal paths and port
    /// 1234 on both give true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool DaemonEquals(CLicenseDaemon* daemon, CLicenseDaemon* other)
    {
        if (CompareNoCase(DaemonGetName(daemon), GetString((ATL.CSimpleString*)DaemonGetName(other))) != 0)
            return false;
        if (CompareNoCase(DaemonGetDaemonPath(daemon), GetString((ATL.CSimpleString*)DaemonGetDaemonPath(other))) != 0)
            return false;
        if (CompareNoCase(DaemonGetOptionPath(daemon), GetString((ATL.CSimpleString*)DaemonGetOptionPath(other))) != 0)
            return false;
        return DaemonGetPort(daemon) == DaemonGetPort(other);
    }

    /// <summary>
    /// Daemon layout used by these accessors: name at 4, daemon path at 8, option path at 12, port
    /// int at 16, next daemon at 20.
    /// </summary>
    internal static int DaemonGetPort(CLicenseDaemon* daemon)
    {
        return *(int*)((byte*)daemon + 16);
    }

    internal static ATL.CString* DaemonGetOptionPath(CLicenseDaemon* daemon)
    {
        return (ATL.CString*)((byte*)daemon + 12);
    }

    internal static ATL.CString* DaemonGetDaemonPath(CLicenseDaemon* daemon)
    {
        return (ATL.CString*)((byte*)daemon + 8);
    }

    internal static ATL.CString* DaemonGetName(CLicenseDaemon* daemon)
    {
        return (ATL.CString*)((byte*)daemon + 4);
    }

    /// <summary>
    /// A null next pointer ends the daemon list.
    /// </summary>
    internal static CLicenseDaemon* DaemonGetNext(CLicenseDaemon* daemon)
    {
        return *(CLicenseDaemon**)((byte*)daemon + 20);
    }

    /// <summary>
    /// A daemon pile keeps its first daemon pointer at offset 4.
    /// </summary>
    internal static CLicenseDaemon* DaemonPileGetFirst(CLicenseDaemonPile* pile)
    {
        return *(CLicenseDaemon**)((byte*)pile + 4);
    }

    /// <summary>
    /// Adds a reference to the new server before releasing the old one, so assigning the same
    /// server again never lets its count reach 0 in between; either pointer may be null. A count of
    /// 1 goes to 2 and then back to 1.
    /// </summary>
    internal static void FileInfoSetServerInfo(CLicenseFileInfo* fileInfo, CLicenseServerInfo* serverInfo)
    {
        CLicenseServerInfo* previous = *(CLicenseServerInfo**)((byte*)fileInfo + 12);
        if (serverInfo != null)
            ServerInfoAddRef(serverInfo);
        *(CLicenseServerInfo**)((byte*)fileInfo + 12) = serverInfo;
        if (previous != null)
            ServerInfoRelease(previous);
    }

    /// <summary>
    /// Compares only the identity of the shared server object, so two file infos on distinct
    /// servers with equal content are unequal.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool FileInfoEquals(CLicenseFileInfo* fileInfo, CLicenseFileInfo* other)
    {
        return FileInfoGetServer(fileInfo) == FileInfoGetServer(other);
    }

    /// <summary>
    /// The server's reference count sits at offset 4; the increment is a plain read-modify-write,
    /// so callers must serialize access.
    /// </summary>
    internal static void ServerInfoAddRef(CLicenseServerInfo* serverInfo)
    {
        *(int*)((byte*)serverInfo + 4) = *(int*)((byte*)serverInfo + 4) + 1;
    }

    /// <summary>
    /// The file info's reference count sits at offset 8 and is also readable through
    /// FileInfoGetReferenceCount.
    /// </summary>
    internal static void FileInfoAddRef(CLicenseFileInfo* fileInfo)
    {
        *(int*)((byte*)fileInfo + 8) = *(int*)((byte*)fileInfo + 8) + 1;
    }

    /// <summary>
    /// With a null source, the item is reset: scalars and flags become 0, its file info reference
    /// is released and cleared, and each listed string is emptied. Otherwise scalars, flags and
    /// listed strings are copied from source, and the file info pointer is shared with an added
    /// reference. The links at 100 and 104 are zeroed in both cases, so the copy is not threaded
    /// into source's list.
    /// </summary>
    internal static CLicenseItem* ItemAssign(CLicenseItem* item, CLicenseItem* source)
    {
        byte* target = (byte*)item;
        if (source == null)
        {
            *(int*)(target + 36) = 0;
            target[40] = 0;
            *(int*)(target + 44) = 0;
            target[68] = 0;
            *(int*)(target + 96) = 0;
            *(int*)(target + 92) = 0;
            *(int*)(target + 100) = 0;
            *(int*)(target + 104) = 0;
            *(int*)(target + 60) = 0;
            target[32] = 0;
            *(int*)(target + 48) = 0;
            // Released before clearing, so the last holder's release can free the file info.
            CLicenseFileInfo* fileInfo = *(CLicenseFileInfo**)(target + 88);
            if (fileInfo != null)
                FileInfoRelease(fileInfo);
            *(CLicenseFileInfo**)(target + 88) = null;
            foreach (int offset in ItemStringOffsets)
                Empty((ATL.CSimpleString*)(target + offset));
        }
        else
        {
            byte* from = (byte*)source;
            *(int*)(target + 36) = *(int*)(from + 36);
            target[40] = from[40];
            *(int*)(target + 44) = *(int*)(from + 44);
            target[68] = from[68];
            *(int*)(target + 96) = *(int*)(from + 96);
            *(int*)(target + 92) = *(int*)(from + 92);
            *(int*)(target + 100) = 0;
            *(int*)(target + 104) = 0;
            *(int*)(target + 60) = *(int*)(from + 60);
            target[32] = from[32];
            *(int*)(target + 48) = *(int*)(from + 48);
            // Destination strings must already be constructed, since Assign is an assignment
            // rather than a construction.
            foreach (int offset in ItemStringOffsets)
                Assign((ATL.CString*)(target + offset), (ATL.CString*)(from + offset));
            *(CLicenseFileInfo**)(target + 88) = *(CLicenseFileInfo**)(from + 88);
            if (*(CLicenseFileInfo**)(target + 88) != null)
                FileInfoAddRef(*(CLicenseFileInfo**)(target + 88));
        }
        return item;
    }

    /// <summary>
    /// Searches only items after this one, comparing serial numbers case-sensitively, so earlier
    /// duplicates are not found. For the list A(sn 1), B(sn 2), C(sn 1), starting from A gives C
    /// and starting from C gives null.
    /// </summary>
    internal static CLicenseItem* ItemFindNextWithSameSerialNumber(CLicenseItem* item)
    {
        for (CLicenseItem* next = ItemGetNext(item); next != null; next = ItemGetNext(next))
        {
            if (StringEquals(ItemGetSerialNumber(next), ItemGetSerialNumber(item)))
                return next;
        }
        return null;
    }

    /// <summary>
    /// Compares server pointers reached through each item's file info at offset 88; both items need
    /// a file info, since neither is checked for null.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ItemHasSameServer(CLicenseItem* item, CLicenseItem* other)
    {
        return FileInfoGetServer(*(CLicenseFileInfo**)((byte*)item + 88)) == FileInfoGetServer(*(CLicenseFileInfo**)((byte*)other + 88));
    }

    /// <summary>
    /// Prefers the item's own host id at offset 4. When that is empty, it falls back to the first
    /// host id of the item's server, which then needs a file info and a server.
    /// </summary>
    internal static ATL.CString* ItemGetHostId(CLicenseItem* item)
    {
        if (!IsEmpty((ATL.CSimpleString*)((byte*)item + 4)))
            return (ATL.CString*)((byte*)item + 4);
        return FileInfoGetHostId1(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    /// <summary>
    /// Case-insensitive comparison of the full line text at offset 84.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ItemMatches(CLicenseItem* item, CLicenseItem* pCompItem)
    {
        return CompareNoCase((ATL.CString*)((byte*)item + 84), GetString((ATL.CSimpleString*)((byte*)pCompItem + 84))) == 0;
    }

    /// <summary>
    /// Case-sensitive comparison of two CStrings.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool StringEquals(ATL.CString* str1, ATL.CString* str2)
    {
        return Compare(str1, GetString((ATL.CSimpleString*)str2)) == 0;
    }

    /// <summary>
    /// The span is stored as whole seconds; division by 3600 truncates toward zero, so 7199 seconds
    /// gives 1 hour and -3599 gives 0.
    /// </summary>
    internal static long GetTotalHours(ATL.CTimeSpan* span)
    {
        return *(long*)span / 3600L;
    }

    /// <summary>
    /// Stores the 64-bit second count directly as the span's only field.
    /// </summary>
    internal static ATL.CTimeSpan* TimeSpanConstruct(ATL.CTimeSpan* span, long time)
    {
        *(long*)span = time;
        return span;
    }

    /// <summary>
    /// Stores the 64-bit time value directly as the time's only field.
    /// </summary>
    internal static ATL.CTime* TimeConstruct(ATL.CTime* value, long time)
    {
        *(long*)value = time;
        return value;
    }

    /// <summary>
    /// Passes a null out pointer to _time64, so only its return value is used.
    /// </summary>
    internal static ATL.CTime* TimeConstructNow(ATL.CTime* value)
    {
        TimeConstruct(value, _time64(null));
        return value;
    }

    /// <summary>
    /// Server layout: reference count at 4, next at 8, names at 16/20/24, host ids at 28/32/36 and
    /// ports, held as strings, at 40/44/48.
    /// </summary>
    internal static ATL.CString* ServerGetHostId1(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 28);
    }

    /// <summary>
    /// Goes through the file info's server without null checks, so both must exist; the other
    /// FileInfoGet and ItemGetServer accessors follow the same rule.
    /// </summary>
    internal static ATL.CString* FileInfoGetHostId1(CLicenseFileInfo* fileInfo)
    {
        return ServerGetHostId1(FileInfoGetServer(fileInfo));
    }

    /// <summary>
    /// Byte at offset 16; any nonzero value counts as true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool FileInfoGetFirstFlag(CLicenseFileInfo* fileInfo)
    {
        return *((byte*)fileInfo + 16) != 0;
    }

    /// <summary>
    /// True when the string at offset 36 is non-empty.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool FileInfoHasDescription(CLicenseFileInfo* fileInfo)
    {
        return !IsEmpty((ATL.CSimpleString*)((byte*)fileInfo + 36));
    }

    internal static CLicenseServerInfo* FileInfoGetServer(CLicenseFileInfo* fileInfo)
    {
        return *(CLicenseServerInfo**)((byte*)fileInfo + 12);
    }

    internal static ATL.CString* ItemGetSerialNumber(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 20);
    }

    internal static CLicenseItem* ItemGetNext(CLicenseItem* item)
    {
        return *(CLicenseItem**)((byte*)item + 100);
    }

    /// <summary>
    /// One specific HRESULT is turned into a memory exception, and every other value, success codes
    /// included, becomes an OLE exception. Callers must therefore check for failure first, as
    /// VariantInternalCopy does.
    /// </summary>
    internal static void ThrowHResult(int hr)
    {
        if (hr == -2147024882)
            AfxThrowMemoryException();
        else
            AfxThrowOleException(hr);
    }

    /// <summary>
    /// A mangler is laid out as a single CString, so its construction and destruction are those of
    /// the string, and ManglerGetText returns the same address.
    /// </summary>
    internal static CLicenseMangler* ManglerConstruct(CLicenseMangler* mangler)
    {
        StringConstruct((ATL.CString*)mangler);
        return mangler;
    }

    internal static void ManglerDestroy(CLicenseMangler* mangler)
    {
        StringDestroy((ATL.CString*)mangler);
    }

    /// <summary>
    /// Bit 0 of flags decides whether the memory is freed after destruction; without it, only the
    /// destructor runs, for storage owned elsewhere. Flags 1 destroys and deletes, while flags 0
    /// only destroys; the pointer is returned either way.
    /// </summary>
    internal static void* StringScalarDelete(ATL.CString* str, uint flags)
    {
        StringDestroy(str);
        if ((flags & 1u) != 0u)
            delete(str);
        return str;
    }

    /// <summary>
    /// Returns NoError without reading mangler or pathArray.
    /// </summary>
    internal static eMANGLERERROR ManglerProcess(CLicenseMangler* mangler, CStringArray* pathArray)
    {
        return eMANGLERERROR.NoError;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool StringNotEquals(ATL.CString* str1, ATL.CString* str2)
    {
        return Compare(str1, GetString((ATL.CSimpleString*)str2)) != 0;
    }

    /// <summary>
    /// The daemon pile is embedded at offset 24 of a file info, so its first-daemon pointer lies at
    /// offset 28.
    /// </summary>
    internal static CLicenseDaemon* FileInfoGetFirstDaemon(CLicenseFileInfo* fileInfo)
    {
        return DaemonPileGetFirst((CLicenseDaemonPile*)((byte*)fileInfo + 24));
    }

    internal static ATL.CString* ServerGetName1(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 16);
    }

    internal static ATL.CString* FileInfoGetServerName1(CLicenseFileInfo* fileInfo)
    {
        return ServerGetName1(FileInfoGetServer(fileInfo));
    }

    /// <summary>
    /// The next file info pointer sits at offset 20; null ends the list.
    /// </summary>
    internal static CLicenseFileInfo* FileInfoGetNext(CLicenseFileInfo* fileInfo)
    {
        return *(CLicenseFileInfo**)((byte*)fileInfo + 20);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool FileInfoGetSecondFlag(CLicenseFileInfo* fileInfo)
    {
        return *((byte*)fileInfo + 44) != 0;
    }

    internal static int FileInfoGetReferenceCount(CLicenseFileInfo* fileInfo)
    {
        return *(int*)((byte*)fileInfo + 8);
    }

    /// <summary>
    /// A file pile keeps its first file info at offset 4.
    /// </summary>
    internal static CLicenseFileInfo* FilePileGetFirst(CLicenseFilePile* pile)
    {
        return *(CLicenseFileInfo**)((byte*)pile + 4);
    }

    /// <summary>
    /// Array layout: data pointer at 4 and size at 8, with elements 4 bytes apart. An index that is
    /// negative or not below the size throws an invalid-argument exception. With size 3, index 2
    /// gives data+8 and index 3 throws.
    /// </summary>
    internal static ATL.CString* StringArrayElementAt(CStringArray* array, int nIndex)
    {
        if (nIndex < 0 || nIndex >= *(int*)((byte*)array + 8))
            AfxThrowInvalidArgException();
        return (ATL.CString*)(*(byte**)((byte*)array + 4) + nIndex * 4);
    }

    internal static ATL.CString* StringArrayGetAt(CStringArray* array, int nIndex)
    {
        return StringArrayElementAt(array, nIndex);
    }

    internal static int StringArrayGetSize(CStringArray* array)
    {
        return *(int*)((byte*)array + 8);
    }

    internal static int PtrArrayGetSize(CPtrArray* array)
    {
        return *(int*)((byte*)array + 8);
    }

    /// <summary>
    /// The value is stored signed and returned unsigned, so a negative stored value comes back as a
    /// large number.
    /// </summary>
    internal static uint ItemGetEndLine(CLicenseItem* item)
    {
        return (uint)*(int*)((byte*)item + 96);
    }

    /// <summary>
    /// Appends at the current size, relying on SetAtGrow to enlarge the array, and returns the new
    /// element's index; with size 2, it returns 2.
    /// </summary>
    internal static int StringArrayAdd(CStringArray* array, ATL.CString* newElement)
    {
        int index = *(int*)((byte*)array + 8);
        StringArraySetAtGrow(array, index, newElement);
        return index;
    }

    /// <summary>
    /// Same layout and bounds rule as StringArrayElementAt, returning the address of the pointer
    /// slot.
    /// </summary>
    internal static void** PtrArrayElementAt(CPtrArray* array, int nIndex)
    {
        if (nIndex < 0 || nIndex >= *(int*)((byte*)array + 8))
            AfxThrowInvalidArgException();
        return (void**)(*(byte**)((byte*)array + 4) + nIndex * 4);
    }

    internal static void** PtrArrayGetAt(CPtrArray* array, int nIndex)
    {
        return PtrArrayElementAt(array, nIndex);
    }

    /// <summary>
    /// Returns 1 for an empty array and 0 otherwise, as an int rather than a bool.
    /// </summary>
    internal static int PtrArrayIsEmpty(CPtrArray* array)
    {
        return *(int*)((byte*)array + 8) == 0 ? 1 : 0;
    }

    /// <summary>
    /// Base-object hooks with empty bodies: destruction, serialization, validation and dumping have
    /// no effect.
    /// </summary>
    internal static void CObjectDestroy(CObject* obj)
    {
    }

    internal static void ExceptionDestroy(CException* exception)
    {
        CObjectDestroy((CObject*)exception);
    }

    internal static void OperatorDelete(void* p)
    {
        delete(p);
    }

    internal static void CObjectSerialize(CObject* obj, CArchive* ar)
    {
    }

    internal static void CObjectAssertValid(CObject* obj)
    {
    }

    internal static void CObjectDump(CObject* obj, CDumpContext* dc)
    {
    }

    /// <summary>
    /// Appends at the current size through PtrArraySetAtGrow and returns the new index.
    /// </summary>
    internal static int PtrArrayAdd(CPtrArray* array, void* newElement)
    {
        int index = *(int*)((byte*)array + 8);
        PtrArraySetAtGrow(array, index, newElement);
        return index;
    }

    /// <summary>
    /// Pile layout: first item at 4 and item count at 12; PileCopy also copies the int at 8.
    /// </summary>
    internal static CLicenseItem* PileGetFirst(CLicensePile* pile)
    {
        return *(CLicenseItem**)((byte*)pile + 4);
    }

    internal static void** PtrArrayGetData(CPtrArray* array)
    {
        return *(void***)((byte*)array + 4);
    }

    internal static int PtrArrayGetCount(CPtrArray* array)
    {
        return *(int*)((byte*)array + 8);
    }

    internal static uint ItemGetStartLine(CLicenseItem* item)
    {
        return (uint)*(int*)((byte*)item + 92);
    }

    internal static ATL.CString* FileInfoGetPath(CLicenseFileInfo* fileInfo)
    {
        return (ATL.CString*)((byte*)fileInfo + 4);
    }

    /// <summary>
    /// The item's file path is the path at offset 4 of its file info, which must not be null.
    /// </summary>
    internal static ATL.CString* ItemGetFilePath(CLicenseItem* item)
    {
        return FileInfoGetPath(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    /// <summary>
    /// Stores only the pointer at offset 4, so the array must stay alive while the parser uses it.
    /// </summary>
    internal static void ParserSetPathArray(CLicenseParser* parser, CStringArray* pathArray)
    {
        *(CStringArray**)((byte*)parser + 4) = pathArray;
    }

    /// <summary>
    /// Clears parser state: the ints at 20, 44 and 76, the byte at 48, the strings at 16 and 32,
    /// and three groups of three strings with a 4-byte stride. Index 1 empties the strings at 84,
    /// 96 and 108. The path array at 4 and the exception list at 36 are not touched.
    /// </summary>
    internal static void ParserReset(CLicenseParser* parser)
    {
        byte* fields = (byte*)parser;
        *(int*)(fields + 20) = 0;
        Empty((ATL.CSimpleString*)(fields + 16));
        Empty((ATL.CSimpleString*)(fields + 32));
        *(int*)(fields + 44) = 0;
        fields[48] = 0;
        *(int*)(fields + 76) = 0;
        for (int index = 0; index < 3; index++)
        {
            Empty((ATL.CSimpleString*)(fields + 80 + index * 4));
            Empty((ATL.CSimpleString*)(fields + 92 + index * 4));
            Empty((ATL.CSimpleString*)(fields + 104 + index * 4));
        }
    }

    /// <summary>
    /// Reads a property name, then an optional '=value' from what remains in input. value is
    /// emptied first, so a property without '=' returns true with an empty value, while '='
    /// followed only by whitespace sets MissingValue and returns false. A remainder of '  =  x' is
    /// trimmed to '=  x', loses the '=', is trimmed to 'x' and goes to ParserReadValue.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ParserReadPropertyValue(CLicenseParser* parser, ATL.CString* input, ATL.CString* property, ATL.CString* value)
    {
        Empty((ATL.CSimpleString*)value);
        if (!ParserReadProperty(parser, input, property))
            return false;
        Assign(input, TrimLeft(input));
        if (IsEmpty((ATL.CSimpleString*)input))
            return true;
        // Any character other than '=' is left in input for the caller to read as the next token.
        if (GetAt((ATL.CSimpleString*)input, 0) != '=')
            return true;
        StringDelete(input, 0, 1);
        Assign(input, TrimLeft(input));
        if (IsEmpty((ATL.CSimpleString*)input))
        {
            ParserSetError(parser, ePARSERERROR.MissingValue);
            return false;
        }
        return ParserReadValue(parser, input, value);
    }

    /// <summary>
    /// These three wrappers differ only in the line type attached to the added line.
    /// </summary>
    internal static void ParserAddFeatureLine(CLicenseParser* parser, ATL.CString* logicalLine)
    {
        ParserAddLine(parser, eLINETYPE.Feature, logicalLine);
    }

    internal static void ParserAddIncrementLine(CLicenseParser* parser, ATL.CString* logicalLine)
    {
        ParserAddLine(parser, eLINETYPE.Increment, logicalLine);
    }

    internal static void ParserAddUpgradeLine(CLicenseParser* parser, ATL.CString* logicalLine)
    {
        ParserAddLine(parser, eLINETYPE.Upgrade, logicalLine);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool StringEquals(ATL.CString* str1, sbyte* psz2)
    {
        return Compare(str1, psz2) == 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool StringNotEquals(ATL.CString* str1, sbyte* psz2)
    {
        return Compare(str1, psz2) != 0;
    }

    /// <summary>
    /// Adds to the daemon pile embedded at offset 24 of the file info.
    /// </summary>
    internal static void FileInfoAddDaemon(CLicenseFileInfo* fileInfo, ATL.CString* name, ATL.CString* daemonPath, ATL.CString* optionPath, int port)
    {
        DaemonPileAdd((CLicenseDaemonPile*)((byte*)fileInfo + 24), name, daemonPath, optionPath, port);
    }

    /// <summary>
    /// Same bounds check and 4-byte stride as StringArrayElementAt.
    /// </summary>
    internal static ATL.CString* StringArrayGetElement(CStringArray* array, int nIndex)
    {
        if (nIndex < 0 || nIndex >= *(int*)((byte*)array + 8))
            AfxThrowInvalidArgException();
        return (ATL.CString*)(*(byte**)((byte*)array + 4) + nIndex * 4);
    }

    /// <summary>
    /// Same flag rule as StringScalarDelete: bit 0 frees the pile memory after PileDestroy.
    /// </summary>
    internal static void* PileScalarDelete(CLicensePile* pile, uint flags)
    {
        PileDestroy(pile);
        if ((flags & 1u) != 0u)
            delete(pile);
        return pile;
    }

    internal static ATL.CString* ItemGetVersion(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 16);
    }

    internal static ATL.CString* ItemGetVendor(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 12);
    }

    internal static ATL.CString* ItemGetName(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 8);
    }

    /// <summary>
    /// The int at offset 48 is reinterpreted as eLINETYPE without a range check.
    /// </summary>
    internal static eLINETYPE ItemGetLineType(CLicenseItem* item)
    {
        return (eLINETYPE)(*(int*)((byte*)item + 48));
    }

    /// <summary>
    /// Parser exceptions form a list linked at offset 4, and the parser holds its head at offset
    /// 36.
    /// </summary>
    internal static CLicenseParserException* ParserExceptionGetNext(CLicenseParserException* exception)
    {
        return *(CLicenseParserException**)((byte*)exception + 4);
    }

    internal static CLicenseParserException* ParserGetException(CLicenseParser* parser)
    {
        return *(CLicenseParserException**)((byte*)parser + 36);
    }

    /// <summary>
    /// Reads next before removing the current item, because removal may free it and its link could
    /// not be read afterwards.
    /// </summary>
    internal static void PileRemoveAll(CLicensePile* pile)
    {
        CLicenseItem* item = PileGetFirst(pile);
        while (item != null)
        {
            CLicenseItem* next = ItemGetNext(item);
            PileRemoveItem(pile, item);
            item = next;
        }
    }

    /// <summary>
    /// Returns the first item whose serial number matches exactly (case-sensitive), or null.
    /// </summary>
    internal static CLicenseItem* PileFindBySerialNumber(CLicensePile* pile, ATL.CString* sn)
    {
        for (CLicenseItem* item = PileGetFirst(pile); item != null; item = ItemGetNext(item))
        {
            if (StringEquals(ItemGetSerialNumber(item), sn))
                return item;
        }
        return null;
    }

    /// <summary>
    /// Removes only the first item whose line text matches ignoring case, and returns 1 if one was
    /// removed or 0 if none. The loop breaks right after removal, so the removed item's link is
    /// never followed.
    /// </summary>
    internal static int PileRemoveMatchingItem(CLicensePile* pile, CLicenseItem* pItem)
    {
        CLicenseItem* item;
        for (item = PileGetFirst(pile); item != null; item = ItemGetNext(item))
        {
            if (ItemMatches(item, pItem))
            {
                PileRemoveItem(pile, item);
                break;
            }
        }
        return item == null ? 0 : 1;
    }

    /// <summary>
    /// Sets the count at offset 12 to 0 after removing all items; the return value is always 0.
    /// </summary>
    internal static int PileClear(CLicensePile* pile)
    {
        PileRemoveAll(pile);
        *(int*)((byte*)pile + 12) = 0;
        return 0;
    }

    internal static int PileGetCount(CLicensePile* pile)
    {
        return *(int*)((byte*)pile + 12);
    }

    /// <summary>
    /// Follows the item's own next link.
    /// </summary>
    internal static CLicenseItem* PileGetNext(CLicensePile* pile, CLicenseItem* pItem)
    {
        return ItemGetNext(pItem);
    }

    /// <summary>
    /// Appends each item's effective host id (its own, or else its server's) unless an equal one,
    /// ignoring case, is already in arHostids; entries present before the call also count. Returns
    /// the array's total size. Starting empty, items with 'A', 'a' and 'B' leave 'A' and 'B' and
    /// return 2.
    /// </summary>
    internal static int PileCollectHostIds(CLicensePile* pile, CStringArray* arHostids)
    {
        for (CLicenseItem* item = PileGetFirst(pile); item != null; item = PileGetNext(pile, item))
        {
            if (StringArrayGetSize(arHostids) == 0)
            {
                StringArrayAdd(arHostids, ItemGetHostId(item));
            }
            else
            {
                bool found = false;
                for (int index = 0; index < StringArrayGetSize(arHostids); index++)
                {
                    // The scan continues after a match; found only needs to become true once.
                    if (CompareNoCase(StringArrayGetElement(arHostids, index), GetString((ATL.CSimpleString*)ItemGetHostId(item))) == 0)
                        found = true;
                }
                if (!found)
                    StringArrayAdd(arHostids, ItemGetHostId(item));
            }
        }
        return StringArrayGetSize(arHostids);
    }

    internal static ATL.CString* ItemGetServerHostId1(CLicenseItem* item)
    {
        return FileInfoGetHostId1(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* ItemGetSignature(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 56);
    }

    /// <summary>
    /// The value is stored signed at offset 44 and returned unsigned.
    /// </summary>
    internal static uint ItemGetSecondNumber(CLicenseItem* item)
    {
        return (uint)*(int*)((byte*)item + 44);
    }

    /// <summary>
    /// Two empty names are equal, exactly one empty name is unequal, and otherwise the names are
    /// compared ignoring case.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ServerNamesEqual(CLicenseServerInfo* server, ATL.CString* name1, ATL.CString* name2)
    {
        bool empty1 = IsEmpty((ATL.CSimpleString*)name1);
        bool empty2 = IsEmpty((ATL.CSimpleString*)name2);
        if (empty1 && empty2)
            return true;
        if (empty1 ^ empty2)
            return false;
        return CompareNoCase(name1, GetString((ATL.CSimpleString*)name2)) == 0;
    }

    /// <summary>
    /// Case-sensitive; the sign of the result follows Compare.
    /// </summary>
    internal static int CompareStrings(ATL.CString* item1, ATL.CString* item2)
    {
        return Compare(item1, GetString((ATL.CSimpleString*)item2));
    }

    /// <summary>
    /// Empty ports are handled as in ServerNamesEqual; otherwise ports are compared as numbers via
    /// atoi. So '027000' equals '27000', and two non-numeric strings both read as 0 and compare
    /// equal.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ServerPortsEqual(CLicenseServerInfo* server, ATL.CString* port1, ATL.CString* port2)
    {
        bool empty1 = IsEmpty((ATL.CSimpleString*)port1);
        bool empty2 = IsEmpty((ATL.CSimpleString*)port2);
        if (empty1 && empty2)
            return true;
        if (empty1 ^ empty2)
            return false;
        return atoi(GetString((ATL.CSimpleString*)port1)) == atoi(GetString((ATL.CSimpleString*)port2));
    }

    /// <summary>
    /// The same object is equal at once. If both first host ids are empty, the servers count as
    /// equal without any further checks. Otherwise each host-id slot must be filled on both sides
    /// or on neither, and then the names, host ids and ports must all match under their own rules;
    /// the first mismatch returns false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ServerEquals(CLicenseServerInfo* server, CLicenseServerInfo* other)
    {
        if (server == other)
            return true;
        if (IsEmpty((ATL.CSimpleString*)ServerGetHostId1(server)) && IsEmpty((ATL.CSimpleString*)ServerGetHostId1(other)))
            return true;
        if (IsEmpty((ATL.CSimpleString*)ServerGetHostId1(server)) ^ IsEmpty((ATL.CSimpleString*)ServerGetHostId1(other)))
            return false;
        if (IsEmpty((ATL.CSimpleString*)ServerGetHostId2(server)) ^ IsEmpty((ATL.CSimpleString*)ServerGetHostId2(other)))
            return false;
        if (IsEmpty((ATL.CSimpleString*)ServerGetHostId3(server)) ^ IsEmpty((ATL.CSimpleString*)ServerGetHostId3(other)))
            return false;
        if (!ServerNamesEqual(server, ServerGetName1(server), ServerGetName1(other)))
            return false;
        if (!ServerNamesEqual(server, ServerGetName2(server), ServerGetName2(other)))
            return false;
        if (!ServerNamesEqual(server, ServerGetName3(server), ServerGetName3(other)))
            return false;
        if (!ServerHostIdsEqual(server, ServerGetHostId1(server), ServerGetHostId1(other)))
            return false;
        if (!ServerHostIdsEqual(server, ServerGetHostId2(server), ServerGetHostId2(other)))
            return false;
        if (!ServerHostIdsEqual(server, ServerGetHostId3(server), ServerGetHostId3(other)))
            return false;
        if (!ServerPortsEqual(server, ServerGetPort1(server), ServerGetPort1(other)))
            return false;
        if (!ServerPortsEqual(server, ServerGetPort2(server), ServerGetPort2(other)))
            return false;
        if (!ServerPortsEqual(server, ServerGetPort3(server), ServerGetPort3(other)))
            return false;
        return true;
    }

    internal static ATL.CString* ServerGetPort3(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 48);
    }

    internal static ATL.CString* ServerGetPort2(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 44);
    }

    internal static ATL.CString* ServerGetPort1(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 40);
    }

    internal static ATL.CString* ServerGetName3(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 24);
    }

    internal static ATL.CString* ServerGetName2(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 20);
    }

    internal static ATL.CString* ServerGetHostId3(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 36);
    }

    internal static ATL.CString* ServerGetHostId2(CLicenseServerInfo* server)
    {
        return (ATL.CString*)((byte*)server + 32);
    }

    /// <summary>
    /// Returns the array's element storage, which is valid only until the array is resized.
    /// </summary>
    internal static ATL.CString* StringArrayGetData(CStringArray* array)
    {
        return *(ATL.CString**)((byte*)array + 4);
    }

    internal static int StringArrayGetCount(CStringArray* array)
    {
        return *(int*)((byte*)array + 8);
    }

    /// <summary>
    /// Uses the same read-next-before-remove pattern as PileRemoveAll; the pile's first server is
    /// at offset 4.
    /// </summary>
    internal static void ServerPileRemoveAll(CLicenseServerPile* pile)
    {
        CLicenseServerInfo* server = *(CLicenseServerInfo**)((byte*)pile + 4);
        while (server != null)
        {
            CLicenseServerInfo* next = ServerGetNext(server);
            ServerPileRemove(pile, server);
            server = next;
        }
    }

    internal static CLicenseServerInfo* ServerGetNext(CLicenseServerInfo* server)
    {
        return *(CLicenseServerInfo**)((byte*)server + 8);
    }

    internal static ATL.IAtlStringMgr* GetStringManager()
    {
        return AfxGetStringManager();
    }

    /// <summary>
    /// Byte flags at offsets 32 and 40; any nonzero value reads as true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ItemGetFirstFlag(CLicenseItem* item)
    {
        return *((byte*)item + 32) != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ItemGetSecondFlag(CLicenseItem* item)
    {
        return *((byte*)item + 40) != 0;
    }

    internal static uint ItemGetFirstNumber(CLicenseItem* item)
    {
        return (uint)*(int*)((byte*)item + 36);
    }

    internal static ATL.CString* ItemGetComment(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 80);
    }

    internal static ATL.CString* ItemGetNotice(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 76);
    }

    internal static ATL.CString* ItemGetExpirationDate(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 24);
    }

    internal static ATL.CString* ItemGetIssuer(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 72);
    }

    internal static ATL.CString* FileInfoGetPort3(CLicenseFileInfo* fileInfo)
    {
        return ServerGetPort3(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerPort3(CLicenseItem* item)
    {
        return FileInfoGetPort3(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetPort2(CLicenseFileInfo* fileInfo)
    {
        return ServerGetPort2(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerPort2(CLicenseItem* item)
    {
        return FileInfoGetPort2(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetPort1(CLicenseFileInfo* fileInfo)
    {
        return ServerGetPort1(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerPort1(CLicenseItem* item)
    {
        return FileInfoGetPort1(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetHostId3(CLicenseFileInfo* fileInfo)
    {
        return ServerGetHostId3(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerHostId3(CLicenseItem* item)
    {
        return FileInfoGetHostId3(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetHostId2(CLicenseFileInfo* fileInfo)
    {
        return ServerGetHostId2(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerHostId2(CLicenseItem* item)
    {
        return FileInfoGetHostId2(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetServerName3(CLicenseFileInfo* fileInfo)
    {
        return ServerGetName3(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerName3(CLicenseItem* item)
    {
        return FileInfoGetServerName3(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* FileInfoGetServerName2(CLicenseFileInfo* fileInfo)
    {
        return ServerGetName2(FileInfoGetServer(fileInfo));
    }

    internal static ATL.CString* ItemGetServerName2(CLicenseItem* item)
    {
        return FileInfoGetServerName2(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* ItemGetServerName1(CLicenseItem* item)
    {
        return FileInfoGetServerName1(*(CLicenseFileInfo**)((byte*)item + 88));
    }

    internal static ATL.CString* ItemGetLine(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 84);
    }

    internal static ATL.CString* ItemGetKey(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 52);
    }

    internal static ATL.CString* ItemGetVendorString(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 64);
    }

    internal static ATL.CString* ItemGetStartDate(CLicenseItem* item)
    {
        return (ATL.CString*)((byte*)item + 28);
    }

    /// <summary>
    /// The mangler's text is the mangler itself, since it is laid out as one CString.
    /// </summary>
    internal static ATL.CString* ManglerGetText(CLicenseMangler* mangler)
    {
        return (ATL.CString*)mangler;
    }

    /// <summary>
    /// Parser exception layout: next at 4, error code at 8, line text at 12, message at 16, line
    /// number at 20.
    /// </summary>
    internal static ATL.CString* ParserExceptionGetMessage(CLicenseParserException* exception)
    {
        return (ATL.CString*)((byte*)exception + 16);
    }

    internal static ATL.CString* ParserExceptionGetLine(CLicenseParserException* exception)
    {
        return (ATL.CString*)((byte*)exception + 12);
    }

    internal static uint ParserExceptionGetLineNumber(CLicenseParserException* exception)
    {
        return (uint)*(int*)((byte*)exception + 20);
    }

    internal static ePARSERERROR ParserExceptionGetError(CLicenseParserException* exception)
    {
        return (ePARSERERROR)(*(int*)((byte*)exception + 8));
    }

    /// <summary>
    /// Allocation only; the caller must construct the object in the returned memory.
    /// </summary>
    internal static void* AllocateObject(uint nSize)
    {
        return @new(nSize);
    }

    /// <summary>
    /// The reader and writer hooks have empty bodies, so construction and destruction do no work.
    /// </summary>
    internal static void SequentialReaderConstruct(CSequentialReader* reader)
    {
    }

    internal static void SequentialReaderDestroy(CSequentialReader* reader)
    {
    }

    internal static void SequentialWriterDestroy(CSequentialWriter* writer)
    {
    }

    /// <summary>
    /// Deletes the underlying critical section and returns 0 in every case.
    /// </summary>
    internal static int CriticalSectionTerm(ATL.CComCriticalSection* criticalSection)
    {
        DeleteCriticalSection((_RTL_CRITICAL_SECTION*)criticalSection);
        return 0;
    }

    /// <summary>
    /// Assigns through the base helper, using the raw interface pointer held by lp.
    /// </summary>
    [SpecialName]
    internal static ATL.CComPtrInterface* InterfacePtrAssign(ATL.CComPtrInterface* ptr, ATL.CComPtrInterface* lp)
    {
        InterfacePtrBaseAssign((ATL.CComPtrBaseInterface*)ptr, *(void**)lp);
        return ptr;
    }

    /// <summary>
    /// Passes lp's raw IUnknown pointer to UnknownPtrAssign.
    /// </summary>
    [SpecialName]
    internal static ATL.CComQIPtrUnknown* UnknownQIPtrAssign(ATL.CComQIPtrUnknown* ptr, ATL.CComQIPtrUnknown* lp)
    {
        UnknownPtrAssign((ATL.CComPtrUnknown*)ptr, *(IUnknown**)lp);
        return ptr;
    }

    internal static void UnknownPtrDestroy(ATL.CComPtrUnknown* ptr)
    {
        UnknownPtrBaseDestroy((ATL.CComPtrBaseUnknown*)ptr);
    }

    /// <summary>
    /// Stores a fresh copy of src. If src held a string but the copy came back null, allocation
    /// failed, and the code that ThrowHResult maps to a memory exception is raised.
    /// </summary>
    [SpecialName]
    internal static ATL.CComBSTR* BstrAssign(ATL.CComBSTR* bstr, ATL.CComBSTR* src)
    {
        *(char**)bstr = BstrCopy(src);
        if (!BstrIsNull(src) && BstrIsNull(bstr))
            ThrowHResult(-2147024882);
        return bstr;
    }

    /// <summary>
    /// A null source stays null; otherwise the copy is made with the source's byte length, so the
    /// content is kept byte for byte.
    /// </summary>
    internal static char* BstrCopy(ATL.CComBSTR* bstr)
    {
        if (BstrIsNull(bstr))
            return null;
        char* value = *(char**)bstr;
        if (value != null)
            return SysAllocStringByteLen((sbyte*)value, SysStringByteLen(value));
        return SysAllocStringByteLen(null, 0u);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool BstrIsNull(ATL.CComBSTR* bstr)
    {
        return *(char**)bstr == null;
    }

    /// <summary>
    /// Sets the type field to 0 first, so VariantCopy starts from an empty destination instead of
    /// treating leftover memory as a value to clear.
    /// </summary>
    [SpecialName]
    internal static ATL.CComVariant* VariantConstructCopy(ATL.CComVariant* variant, ATL.CComVariant* varSrc)
    {
        *(short*)variant = 0;
        VariantInternalCopy(variant, (tagVARIANT*)varSrc);
        return variant;
    }

    internal static int VariantCopyTo(ATL.CComVariant* variant, tagVARIANT* pSrc)
    {
        return VariantCopy((tagVARIANT*)variant, pSrc);
    }

    /// <summary>
    /// On failure, records the HRESULT in the variant (type field 10, value at offset 8) before
    /// throwing, so the object is in a defined state if the exception is caught.
    /// </summary>
    internal static void VariantInternalCopy(ATL.CComVariant* variant, tagVARIANT* pSrc)
    {
        int hr = VariantCopyTo(variant, pSrc);
        if (hr < 0)
        {
            *(short*)variant = 10;
            *(int*)((byte*)variant + 8) = hr;
            ThrowHResult(hr);
        }
    }

    /// <summary>
    /// Copies the 64-bit span value and returns span for chaining.
    /// </summary>
    [SpecialName]
    internal static ATL.CFileTimeSpan* FileTimeSpanAssign(ATL.CFileTimeSpan* span, ATL.CFileTimeSpan* source)
    {
        *(long*)span = *(long*)source;
        return span;
    }

    internal static int _AfxInitManaged()
    {
        return 0;
    }

    /// <summary>
    /// Constructs the string member at offset 20 of archive; nothing is read from arSrc.
    /// </summary>
    [SpecialName]
    internal static CArchive* ArchiveAssign(CArchive* archive, CArchive* arSrc)
    {
        StringConstruct((ATL.CString*)((byte*)archive + 20));
        return archive;
    }

    [SpecialName]
    internal static CDumpContext* DumpContextAssign(CDumpContext* dc, CDumpContext* dcSrc)
    {
        return dc;
    }

    /// <summary>
    /// Move assignment: the target is nulled and then takes the source's handle, which HandleDetach
    /// leaves null, so only one object holds it.
    /// </summary>
    [SpecialName]
    internal static ATL.CHandle* HandleMoveAssign(ATL.CHandle* handle, ATL.CHandle* source)
    {
        *(void**)handle = null;
        HandleAttach(handle, HandleDetach(source));
        return handle;
    }

    internal static void HandleAttach(ATL.CHandle* handle, void* value)
    {
        *(void**)handle = value;
    }

    /// <summary>
    /// Returns the handle and leaves the holder null, passing ownership to the caller.
    /// </summary>
    internal static void* HandleDetach(ATL.CHandle* handle)
    {
        void* value = *(void**)handle;
        *(void**)handle = null;
        return value;
    }

    internal static ATL.CAtlReleaseManagedClassFactories* ReleaseManagedClassFactoriesConstruct(ATL.CAtlReleaseManagedClassFactories* factories)
    {
        return factories;
    }

    /// <summary>
    /// Moves the key handle: detaching zeroes the source's handle and its int at offset 4, and
    /// attaching gives key the handle, after which key's int at 4 is also 0.
    /// </summary>
    [SpecialName]
    internal static ATL.CRegKey* RegKeyMoveAssign(ATL.CRegKey* key, ATL.CRegKey* source)
    {
        *(HKEY__**)key = null;
        *(int*)((byte*)key + 4) = *(int*)((byte*)source + 4);
        RegKeyAttach(key, RegKeyDetach(source));
        return key;
    }

    internal static HKEY__* RegKeyDetach(ATL.CRegKey* key)
    {
        HKEY__* hKey = *(HKEY__**)key;
        *(HKEY__**)key = null;
        *(int*)((byte*)key + 4) = 0;
        return hKey;
    }

    /// <summary>
    /// Stores hKey and zeroes the int at offset 4.
    /// </summary>
    internal static void RegKeyAttach(ATL.CRegKey* key, HKEY__* hKey)
    {
        *(HKEY__**)key = hKey;
        *(int*)((byte*)key + 4) = 0;
    }

    [SpecialName]
    internal static InterfaceHolder* InterfaceHolderAssign(InterfaceHolder* holder, InterfaceHolder* cp)
    {
        InterfaceHolderBaseAssign((InterfaceHolderBase*)holder, (InterfaceHolderBase*)cp);
        return holder;
    }

    /// <summary>
    /// Copies the ints at 4, 8 and 12, so both piles point at the same first item and report the
    /// same count; the items are shared, not duplicated.
    /// </summary>
    internal static CLicensePile* PileCopy(CLicensePile* pile, CLicensePile* source)
    {
        *(int*)((byte*)pile + 4) = *(int*)((byte*)source + 4);
        *(int*)((byte*)pile + 8) = *(int*)((byte*)source + 8);
        *(int*)((byte*)pile + 12) = *(int*)((byte*)source + 12);
        return pile;
    }

    internal static ATL.CComPtrUnknown* UnknownPtrAssign(ATL.CComPtrUnknown* ptr, IUnknown* lp)
    {
        UnknownPtrBaseAssign((ATL.CComPtrBaseUnknown*)ptr, lp);
        return ptr;
    }

    /// <summary>
    /// Copies the held pointer and then adds a reference, so each holder accounts for one
    /// reference.
    /// </summary>
    [SpecialName]
    internal static InterfaceHolderBase* InterfaceHolderBaseAssign(InterfaceHolderBase* holder, InterfaceHolderBase* cp)
    {
        *(void**)holder = *(void**)cp;
        InterfaceHolderAddRef(holder);
        return holder;
    }

    /// <summary>
    /// Releases the one reference this holder accounts for.
    /// </summary>
    internal static void InterfaceHolderDestroy(InterfaceHolderBase* holder)
    {
        InterfaceHolderRelease(holder);
    }
}
