namespace ComCtrlsNet 
{
	/// <summary>
	/// Word macros from the SDK headers as static functions.
	/// </summary>
	public class Macro 
	{

		/// <summary>
		/// Upper 16 bits, for example 0x12345678 gives 0x1234.
		/// </summary>
		public static ushort HIWORD(uint n) 
		{
			return (ushort)((n >> 16) & 0xffff);
		}

		/// <summary>
		/// Lower 16 bits, for example 0x12345678 gives 0x5678.
		/// </summary>
		public static ushort LOWORD(uint n) 
		{
			return (ushort)(n & 0xffff);
		}
	}
}
