/*
 * Reads the same playback values from a binary stream through BinaryReader: fixed-size ints and
 * doubles, one-byte booleans, and strings stored as a 16-bit character count followed by that many
 * characters.
 */
using System.IO;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class PbkBinary : PbkFile
    {
        private BinaryReader _data;

        public PbkBinary(BinaryReader reader)
        {
            _data = reader;
        }
        
        public override void Close()
        {
            _data.Close();
        }

        public override int ReadInt()
        {
            return _data.ReadInt32();
        }

        public override double ReadDouble()
        {
            return _data.ReadDouble();
        }

        public override bool ReadBool()
        {
            return _data.ReadBoolean();
        }

        public override string ReadString()
        {
            short length = _data.ReadInt16();
            // A stored count of zero yields an empty string.
            return new string(_data.ReadChars(length));
        }

        /// <summary>
        /// Does nothing, so ReadLine on a binary file consumes no data.
        /// </summary>
        public override void ReadLines(int numlines)
        {
            
        }
    }
}
