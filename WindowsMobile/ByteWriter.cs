using System;
using System.IO;
using System.Text;

namespace WindowsMobile
{
    /// <summary>
    /// Builds the data of a command to the phone's agent: Int32 and Int64 little-endian, a bool as
    /// an Int32 0 or 1, text as an Int32 byte count followed by its UTF-16 bytes, bytes the same
    /// way, and a DateTime as its Int64 ticks.
    /// </summary>
    public class ByteWriter
    {
        private MemoryStream stream = new MemoryStream();

        public void Write(int value)
        {
            stream.Write(BitConverter.GetBytes(value), 0, 4);
        }

        public void Write(long value)
        {
            stream.Write(BitConverter.GetBytes(value), 0, 8);
        }

        public void Write(bool value)
        {
            Write(value ? 1 : 0);
        }

        public void Write(DateTime value)
        {
            Write(value.Ticks);
        }

        /// <summary>Null is written as empty text.</summary>
        public void Write(string value)
        {
            Write(Encoding.Unicode.GetBytes(value ?? string.Empty));
        }

        public void Write(byte[] value)
        {
            value = value ?? new byte[0];
            Write(value.Length);
            stream.Write(value, 0, value.Length);
        }

        /// <summary>Everything written so far.</summary>
        public byte[] Buffer
        {
            get
            {
                return stream.ToArray();
            }
        }
    }

    /// <summary>Reads an answer of the phone's agent in the layout that ByteWriter writes.</summary>
    public class ByteReader
    {
        private byte[] data;
        private int position;

        public ByteReader(ref byte[] data)
        {
            this.data = data;
        }

        public int ReadInt32()
        {
            position += 4;
            return BitConverter.ToInt32(data, position - 4);
        }

        public long ReadInt64()
        {
            position += 8;
            return BitConverter.ToInt64(data, position - 8);
        }

        public bool ReadBoolean()
        {
            return ReadInt32() != 0;
        }

        public DateTime ReadDateTime()
        {
            return new DateTime(ReadInt64());
        }

        public string ReadString()
        {
            return Encoding.Unicode.GetString(ReadBytes());
        }

        public byte[] ReadBytes()
        {
            int length = ReadInt32();
            if (length < 0 || position + length > data.Length)
                throw new EndOfStreamException();
            byte[] value = new byte[length];
            Array.Copy(data, position, value, 0, length);
            position += length;
            return value;
        }
    }
}
