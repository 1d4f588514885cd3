/*
 * Lists the machine's network adapters through the Win32 GetAdaptersInfo call, returning each
 * adapter's description and hardware address as a hex string. GetSimpleAdapterInfo calls the API
 * once with no buffer to learn the needed size, allocates that many bytes of unmanaged memory,
 * calls again to fill it, then walks the linked list of IPAdapterInfo records through nextPointer.
 * The structs mirror the native layout so Marshal.PtrToStructure can copy each record; only
 * description, address and the link are read.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Collections;

namespace TorvaZa.SolviTo.FTACore
{
	internal class Win32Util
	{
		const int MAX_ADAPTER_NAME_LENGTH = 256;
		const int MAX_ADAPTER_DESCRIPTION_LENGTH = 128;
		const int MAX_ADAPTER_ADDRESS_LENGTH = 8;

		[DllImport("Iphlpapi.dll", EntryPoint="GetAdaptersInfo", CharSet=CharSet.Ansi)]
		static extern int GetAdaptersInfo(
			IntPtr ipAdapterInfo,
			ref int size
			);

		/// <summary>
		/// Sequential layout must match the native record field for field; unread private fields
		/// hold their places so later fields land at the right offsets, and the +4 on the string
		/// sizes matches the native array lengths.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
		public struct IPAdapterInfo
		{
			public IntPtr nextPointer;
			int comboIndex;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=MAX_ADAPTER_NAME_LENGTH+4)]
			string adapterName;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=MAX_ADAPTER_DESCRIPTION_LENGTH+4)]
			public string description;
			public int addressLength;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=MAX_ADAPTER_ADDRESS_LENGTH)]
			public byte[] address;
			int index;
			int type;
			int dhcpEnabled;
			IntPtr currentIPAddress;
			IPAddrString ipAddressLength;
			IPAddrString gatewayList;
			IPAddrString dhcpServer;
			/// <summary>
			/// A bool marshals as a 4-byte Win32 BOOL by default.
			/// </summary>
			bool haveWINS;
			IPAddrString primaryWINSServer;
			IPAddrString secondaryWINSServer;
			int leaseObtained;
			int leaseExpires; 
		}

		/// <summary>
		/// Embedded by value in IPAdapterInfo, so its size counts toward the offsets of the fields
		/// after it.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
		public struct IPAddrString
		{
			IntPtr nextPtr;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=16)]
			string ipAddressString;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=16)]
			string ipMaskString;
			int context;
		}

		public struct SimpleAdapterInfo
		{
			public string address;
			public string description;
		}

		public static SimpleAdapterInfo[] GetSimpleAdapterInfo()
		{
			int nLen = 0;
			// A zero-length buffer asks only for the size, which comes back in nLen.
			int error = GetAdaptersInfo(IntPtr.Zero, ref nLen);
			if (error == 50)
			{
				// GetAdaptersInfo is not supported on this platform; hand back a
				// single adapter with an empty address and description.
				SimpleAdapterInfo[] sai = new SimpleAdapterInfo[1];
				sai[0].description = "";
				sai[0].address = "";

				return sai;
			}
				
			switch (error)
			{
				case Constants.ERROR_SUCCESS:
				case Constants.ERROR_BUFFER_OVERFLOW:
					// A zero size means there is nothing to read, so an empty array is returned.
					if (nLen == 0)
						return new SimpleAdapterInfo[0] {};

					ArrayList al = new ArrayList(8);

					IntPtr pAdapterInfoBuffer = Marshal.AllocHGlobal(nLen);
					IntPtr pNextAdapterInfo = pAdapterInfoBuffer;
					// Both pointers start at the buffer; pNextAdapterInfo then moves along the
					// list, while pAdapterInfoBuffer is kept for freeing.
					error = GetAdaptersInfo(pNextAdapterInfo, ref nLen);

					try
					{
						switch (error)
						{
							case Constants.ERROR_SUCCESS:
								break;

							case Constants.ERROR_BUFFER_OVERFLOW:
							case Constants.ERROR_INVALID_PARAMETER:
							default:
								// Any result other than success on the filling call throws; the
								// finally block still frees the buffer.
								throw new Exception("Error");
						}

						while (pNextAdapterInfo != IntPtr.Zero) 
						{
							SimpleAdapterInfo simpleAdapterInfo = new SimpleAdapterInfo();
							// Copies the record into managed memory; nextPointer points inside the
							// same buffer, so the walk must end before the finally block frees it.
							IPAdapterInfo nativeAdapterInfo = (IPAdapterInfo) Marshal.PtrToStructure(pNextAdapterInfo, typeof(IPAdapterInfo));
							simpleAdapterInfo.description = nativeAdapterInfo.description;
							StringBuilder sb = new StringBuilder(16);
							// Only addressLength of the 8 address bytes are used, each as two
							// lowercase hex digits: bytes 0x0A, 0xFF with length 2 give "0aff".
							for (int i=0; i < nativeAdapterInfo.addressLength; ++i)
							{
								sb.AppendFormat("{0:x2}", nativeAdapterInfo.address[i]);
							}
							simpleAdapterInfo.address = sb.ToString();
							al.Add(simpleAdapterInfo);

							pNextAdapterInfo = nativeAdapterInfo.nextPointer;
						}
					}
					finally
					{
						Marshal.FreeHGlobal(pAdapterInfoBuffer);
					}

					return (SimpleAdapterInfo[]) al.ToArray(typeof(SimpleAdapterInfo));

				default:
					// Any other first-call result throws with the numeric code as the message.
					throw new Exception(error.ToString());
			}
		}
	}
}
