/*
 * Computes CRC-32 checksums over bytes and ASCII strings. The constructor builds a 256-entry
 * lookup table once, and CalcCRC32 then consumes one byte per table lookup. The string methods
 * encode each string as ASCII and pass the running value along through previousCRC, so hashing
 * "ab" and then "c" gives the same result as hashing "abc".
 */
using System.Text;
using System.Security.Cryptography;

namespace ELDENIA.ADK.UI.CRC32
{
	/// <summary>
    /// Standard 4 byte Crc32 checksum (reflected polynomial 0xEDB88320) with corresponding lookup table
	/// </summary>
	public class CRC32
	{
		/// <summary>
		/// Entry i holds the remainder for the single byte i after eight reflected shift-and-xor
		/// steps, and entry 0 stays 0.
		/// </summary>
		uint[] m_pdwCrc32Table = new uint[256];

		public CRC32()
		{
            uint dwPolynomial = 0xEDB88320;

            for (int i = 0; i < 256; i++)
            {
                uint dwCrc = (uint)i;
                for (int j = 8; j > 0; j--)
                {
                    if ((dwCrc & 1)==1)
                    {
                        dwCrc = (dwCrc >> 1) ^ dwPolynomial;
                    }
                    else
                    {
                        dwCrc >>= 1;
                    }
                }
                m_pdwCrc32Table[i] = dwCrc;
            }

		}

        protected int CalcCRC32(byte[] buffer, int count, int previousCRC)
        {
            // A null buffer or a count of zero or less returns previousCRC unchanged, so empty
            // input leaves a chain untouched.
            if (buffer == null || count <= 0)
                return previousCRC;

            // Inverting on entry and again on exit makes a previousCRC of 0 start from all ones,
            // and lets one call's result seed the next call.
            uint crc = (uint)~previousCRC;
            for (int i = 0; i < count; i++)
            {
                // The low byte of the running value xor the input byte picks the table entry; for
                // example 0xFF ^ 0x61 selects index 0x9E.
                uint lookupValue = (crc & 0xff) ^ buffer[i];

                crc >>= 8;
                crc ^= m_pdwCrc32Table[lookupValue];
            }

            return ~(int)crc;
        }

        public int CalcCRC32FromString( string stringValue, int previousCRC )
        {
            return CalcCRC32FromStringArray(new string[] { stringValue }, previousCRC);
        }

        public int CalcCRC32FromStringArray( string[] stringArray, int previousCRC )
        {
            int crc = previousCRC;
            if (stringArray == null || stringArray.Length == 0)
                return previousCRC;

            for (int i = 0; i < stringArray.Length; i++)
            {
                string stringValue = stringArray[i];
                // Passing Length as the count works because ASCII encoding yields one byte per
                // character.
                crc = CalcCRC32(ASCIIEncoding.ASCII.GetBytes(stringValue), stringValue.Length, crc);
            }

            return crc;
        }
	}
}
