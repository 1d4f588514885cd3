// Test helper: writes a playback file in the layout PBFReader reads, as text or binary. Text: every number is followed
// by a space, a string or label is the rest of its line, headings are whole lines. Binary: little-endian int32 and
// float64, strings as an int16 character count and the characters; labels and headings are not written.
using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ELDENIA.Arena.SimanDataProvider.Tests
{
    public class PlaybackFile
    {
        private readonly bool m_binary;
        private readonly MemoryStream m_stream = new MemoryStream();
        private readonly BinaryWriter m_writer;

        public PlaybackFile(bool binary, int version)
        {
            m_binary = binary;
            m_writer = new BinaryWriter(m_stream, new UTF8Encoding(false));
            Raw("Playback file\nModel: Test.doe\nCreated by the tests\nVersion: " + version + "\nLine 5\nLine 6\n");
            if (binary) m_writer.Write((byte)0x1A); else Raw("\r\n");
        }

        public PlaybackFile Int(int value)
        {
            if (m_binary) m_writer.Write(value); else Raw(value.ToString(CultureInfo.InvariantCulture) + " ");
            return this;
        }

        public PlaybackFile Dbl(double value)
        {
            if (m_binary) m_writer.Write(value); else Raw(value.ToString("R", CultureInfo.InvariantCulture) + " ");
            return this;
        }

        public PlaybackFile Str(string value)
        {
            if (m_binary) { m_writer.Write((short)value.Length); m_writer.Write(value.ToCharArray()); }
            else Raw(value + "\n");
            return this;
        }

        /// <summary>Text only: the label after a header value, a table count or an event's fields.</summary>
        public PlaybackFile Label(string label)
        {
            if (!m_binary) Raw(label + "\n");
            return this;
        }

        /// <summary>Text only: heading lines (or the rest of a line) that the reader skips.</summary>
        public PlaybackFile Lines(int count)
        {
            if (!m_binary) for (int i = 0; i < count; i++) Raw("--\n");
            return this;
        }

        /// <summary>A table: its count (and label), then each item's leading number and the fields the action writes.</summary>
        public PlaybackFile Table(string label, int count, Action<PlaybackFile, int> item)
        {
            Int(count).Label(label);
            for (int i = 1; i <= count; i++) { Int(i); item(this, i); }
            return this;
        }

        /// <summary>An event: its code, its fields, and (text) its name.</summary>
        public PlaybackFile Event(int code, string name, Action<PlaybackFile> fields)
        {
            Int(code);
            if (fields != null) fields(this);
            return Label(name);
        }

        public void Save(string path)
        {
            m_writer.Flush();
            File.WriteAllBytes(path, m_stream.ToArray());
        }

        private void Raw(string text)
        {
            m_writer.Write(Encoding.UTF8.GetBytes(text));
        }
    }
}
