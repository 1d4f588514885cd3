/*
 * Holds COM HRESULT codes as int constants so they can be passed to COMException error codes.
 */
namespace WelraRix.SolviTo.Diagnostics.Reader
{
	/// <summary>
	/// Summary description for HRESULTCode.
	/// </summary>
	public class HRESULTCode
	{
		/// <summary>
		/// A positive success code, unlike the negative E_ codes below; the enumerator uses 1 to
		/// mark the end of the collection and to recognise that case.
		/// </summary>
		public const int S_FALSE = 1;
		/// <summary>
		/// The unchecked cast is needed because these values exceed int.MaxValue and must wrap to
		/// negative ints.
		/// </summary>
		public const int E_UNEXPECTED = unchecked((int)0x8000FFFF);
		public const int E_OUTOFMEMORY = unchecked((int)0x8007000E);
		public const int E_INVALIDARG = unchecked((int)0x80070057);
		public const int E_NOINTERFACE = unchecked((int)0x80004002);
		public const int E_POINTER = unchecked((int)0x80004003);
		public const int E_HANDLE = unchecked((int)0x80070006);
		public const int E_ABORT = unchecked((int)0x80004004);
		public const int E_FAIL = unchecked((int)0x80004005);
		public const int E_ACCESS_DENIED = unchecked((int)0x80070005);
		public const int E_NOTIMPL = unchecked((int)0x80004001);
	}
}
