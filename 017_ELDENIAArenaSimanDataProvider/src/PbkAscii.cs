/*
 * Reads playback values from a text stream. Each numeric read skips leading spaces, collects
 * characters up to the next space or the end of the stream, and parses them with the en-US
 * culture, so a period is the decimal separator whatever the machine's settings. Strings take the
 * rest of the current line, and ReadLines discards whole lines.
 */
using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class PbkAscii : PbkFile
    {
        private StreamReader _data;
        /// <summary>
        /// Created with user overrides turned off (false), so parsing never picks up local
        /// customisations of the en-US formats.
        /// </summary>
        private readonly IFormatProvider UsedCulture = new CultureInfo("en-US", false);

        public PbkAscii(StreamReader data)
        {
            _data = data;
        }

        public override void Close()
        {
            _data.Close();
        }
        
        public override int ReadInt()
        {
            EatWhiteSpace();
            return Int32.Parse(ReadNumber(), UsedCulture);
        }

        public override double ReadDouble()
        {
            EatWhiteSpace();
            return double.Parse(ReadNumber(), UsedCulture);
        }

        public override bool ReadBool()
        {
            EatWhiteSpace();
            // Consumes one character and returns true only when that character is '1'.
            return (_data.Read() == 0x31);
        }

        public override string ReadString()
        {
            EatWhiteSpace();  
            return _data.ReadLine();
        }

        public override void ReadLines(int numlines)
        {
            for (int i = 0; i < numlines; i++)
            {
                // ReadLine returns null once the stream is exhausted, so asking for more lines
                // than remain throws.
                if (_data.ReadLine() == null)
                {
                    throw new Exception("Unexpected end of file.");            
                }
            }
        }

        /// <summary>
        /// Skips only the space character (0x20); tabs and line breaks stay in the stream.
        /// </summary>
        private void EatWhiteSpace()
        {
            while (_data.Peek() == 0x20)
            {
                _data.Read();
            }
        }

        private string ReadNumber()
        {
            StringBuilder result = new StringBuilder();
            // Peek returns -1 at the end of the stream, which also ends the token; an empty token
            // makes the Parse call throw.
            while (_data.Peek() != 0x20 && _data.Peek() != -1)
            {
               result.Append((char)_data.Read());
            }
            return result.ToString();
        }
    }
}
