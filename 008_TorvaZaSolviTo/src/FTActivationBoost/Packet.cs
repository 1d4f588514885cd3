using System;
using System.Text;
using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTActivationBoost {
    /// <summary>
    /// Packet class used to communicate between client and service.
    /// Designed to minimize exceptional case encounters.
    /// </summary>
    class Packet {
       /// <summary>
        /// Standard constructor.
        /// </summary>
        public Packet() :this(new byte[4]) {
        }
        /// <summary>
        /// Hand-in-an-array deserializing constructor.
        /// </summary>
        /// <param name="initData"></param>
        public Packet(byte[] initData) :this(initData, initData.Length) {
        }

        /// <summary>
        /// Hand in array with length argument.
        /// </summary>
        /// <param name="initData"></param>
        /// <param name="initLength"></param>
        public Packet(byte[] initData, int initLength) {
            // Also reached through the two-argument overload; the one-argument overload reads
            // initData.Length first.
            if (null == initData) {
                throw new NullReferenceException();
            }

            try {
                // The first four bytes are a 32bit integer that represents the length of all the data in the array, not counting itself.

                if (initLength < 4) {
                    throw new ArgumentException("Packet length must be at least 4 bytes.");
                }

                // The header is read with BitConverter, so the byte order follows the machine, as
                // in GetBytes.
                Int32 length = BitConverter.ToInt32(initData, 0);

                // The header must match exactly. For example, a packet with one pair "a"="b" holds
                // 4+2+4+2 = 12 bytes after a header of 12, so initLength must be 16.
                if (length + 4 != initLength) {
                    throw new ArgumentException("Embedded packet length doesn't correlate to actual packet length.");
                }

                // The Key-Value pairs are stored in order based on the algorithm below:
                // The first four bytes at an offset are an Int32 representing the number of bytes taken up by the Key.
                // The bytes that make up the key follow immediately after that, and all bytes are encoded as string using UTF-16.
                // The four bytes after that are an Int32 representing the number of bytes taken up by the Value.
                // Likewise the bytes that constitute the Value are immediately following and are encoded in UTF-16.
                // Each of these Key-Value pair sets are immediately stored back-to-back in sequence.

                Int32 offset = 4;           // skip first four bytes that contain total length. The offset always points to the next int32 to be read. Do not read it yourself.

                // read into pieces as described above.
                while (offset < length + 4) {
                    Int32 keyLength = BitConverter.ToInt32(initData, offset);
                    offset += 4;
                    // Stops a key length from reading past the declared end. Negative lengths are
                    // not caught here and fail later in GetString.
                    if (offset + keyLength > length + 4) {
                        throw new ArgumentException("Key length is too long and would index past the end of the packet.");
                    }
                    String key = Encoding.Unicode.GetString(initData, offset, keyLength);        // Unicode is UTF-16 encoding, NOT UTF-8.

                    offset += keyLength;
                    Int32 valueLength = BitConverter.ToInt32(initData, offset);
                    offset += 4;
                    if (offset + valueLength > length + 4) {
                        throw new ArgumentException("Value length is too long and would index past the end of the packet.");
                    }
                    // The reserved key "data" carries raw bytes rather than UTF-16 text. If it
                    // appears more than once, the last one wins.
                    if ("data" == key) {            // check for special key name "data", which means we have a large data to serialize. Add the data to dataAttachments.
                        dataAttachment = new byte[valueLength];
                        for (int i = 0; i < valueLength; ++i) {
                            dataAttachment[i] = initData[offset + i];
                        }
                    } else {
                        String value = Encoding.Unicode.GetString(initData, offset, valueLength); // Unicode is UTF-16 encoding, NOT UTF-8.
                        // For a repeated key, the last value wins.
                        packetDictionary[key] = value;
                    }
                    offset += valueLength;
                }

            } catch (Exception e) {
                // Every parse failure, including those thrown above, is wrapped in a single
                // ArgumentException with the cause as inner exception.
                throw new ArgumentException("Invalid data for Packet initialization.", e);
            }
        }
        /// <summary>
        /// Returns a serialized array of bytes.
        /// </summary>
        public byte[] GetBytes() {
            // dataAttachment is never null because the setter turns null into an empty array.
            List<Byte> result = new List<Byte>(500 + dataAttachment.Length);    // pre-allocate some space for efficiency.
            // A zero placeholder is written first and replaced with the real size once all pairs
            // are written.
            Int32 packetSize = 0;       // In case there is a problem calculating the return value.

            // First four bytes are a 32bit Int representing the length of all the bytes beyond this 32bit int.
            result.AddRange (BitConverter.GetBytes (packetSize)); 

            // Dictionary order is not guaranteed, so the byte layout can differ between runs even
            // when the contents are the same.
            foreach (String key in packetDictionary.Keys) {
                Byte[] keyBytes = Encoding.Unicode.GetBytes(key);       // Unicode is UTF-16 encoding, not UTF-8.
                int keyLength = keyBytes.Length;
                result.AddRange (BitConverter.GetBytes(keyLength));
                result.AddRange(keyBytes);
                packetSize += 4 + keyLength;

                Byte[] dataBytes = Encoding.Unicode.GetBytes(packetDictionary[key]);    // Unicode is UTF-16 encoding, not UTF-8.
                int dataLength = dataBytes.Length;
                result.AddRange(BitConverter.GetBytes(dataLength));
                result.AddRange(dataBytes);
                packetSize += 4 + dataLength;
            }

            // An empty attachment is left out entirely, so the reader keeps its own empty array.
            if (dataAttachment.Length > 0) {
                Byte[] keyBytes = Encoding.Unicode.GetBytes("data");       // Unicode is UTF-16 encoding, not UTF-8.
                int keyLength = keyBytes.Length;
                result.AddRange(BitConverter.GetBytes(keyLength));
                result.AddRange(keyBytes);
                packetSize += 4 + keyLength;

                int dataLength = dataAttachment.Length;
                result.AddRange(BitConverter.GetBytes(dataLength));
                result.AddRange(dataAttachment);
                packetSize += 4 + dataLength;
            }

            // For an empty packet the size is 0 and the result is the 4-byte header alone, which
            // is the same as new byte[4] in the default constructor.
            Byte[] packetLength = BitConverter.GetBytes(packetSize);       // set the packet length, which is all of the array contents, but not including the 32bit int that we store it in.
            result[0] = packetLength[0];
            result[1] = packetLength[1];
            result[2] = packetLength[2];
            result[3] = packetLength[3];
            return result.ToArray();       // The actual length of the array returned will be packetSize + sizeof(int)
            }

        /// <summary>
        /// Property containing a deserialized data attachment byte array.
        /// </summary>
        public byte[] DataAttachment {
            set {
                if (value == null) {
                    // Null is stored as an empty array so that GetBytes can read Length without a
                    // check.
                    dataAttachment = new byte[0];
                } else {
                    // The array is kept by reference, not copied, so later changes by the caller
                    // show up in the packet.
                    dataAttachment = value;
                }
            }
            get {
                return dataAttachment;
            }
        }

        private byte[] dataAttachment = new byte[0];

        /// <summary>
        /// Read/Write property for a key-value pair.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>

        public string this[string index] {
            // A missing key returns null rather than throwing.
            get {
                if (packetDictionary.ContainsKey (index)) 
                    return packetDictionary[index];
                else
                    return null;
            }
            set {
                // add it to dictionary.
                if ("data" == index) {
                    // Text values may not use "data", because on the wire it would be read back as
                    // the binary attachment.
                    throw new ArgumentException ("'data' is a reserved key.");
                }
                packetDictionary[index] = value;
            }
        }

        /// <summary>
        /// a copy of this packet's dictionary
        /// </summary>
        public Dictionary<string,string> PacketDictionary {
            get {
                // Returns a copy, so changing it does not affect the packet and skips the "data"
                // key check.
                return new Dictionary<string,string>(packetDictionary);
            }
        }

        private Dictionary<string, string> packetDictionary = new Dictionary<string, string>();
    }
}
