// Stand-in for the reader interfaces of the diagnostics COM interop assembly (the members 011 implements).
using System;
using System.Runtime.InteropServices;

namespace WelraRix.SolviTo.Diagnostics.PIA
{
	public interface IRNADiagnosticReaderInternal
	{
		void Bind(string strXMLSourceControl, string strFilter, int LCID);
	}

	public interface IRNADiagnosticReader
	{
		void SetExport(int bExport);
		void SetPosition(RNADiagnosticPosition eRelativePosition, int nOffset);
		void SetDirection(RNADiagnosticDirection eDirection);
	}

	public interface IEnumUnknown
	{
		void RemoteNext(UInt32 celt, out Object rgvar, out UInt32 pceltFetched);
		void Skip(UInt32 celt);
		void Reset();
		void Clone(out IEnumUnknown enumUnknown);
	}

	/// <summary>The stream a log item loads from (only the first slot, Read, is called).</summary>
	[ComImport, Guid("0000000c-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IStream
	{
		void Read([Out, MarshalAs(UnmanagedType.LPArray, SizeParamIndex = 1)] byte[] pv, int cb, IntPtr pcbRead);
	}

	public interface IPersistStreamInit
	{
		void Load(IStream pstm);
	}
}
