// Stand-in for Valnenix.System.ByteArray: a growable byte buffer and the big-endian, IA5, hex, BCD,
// code-page and time codecs of the tachograph data formats.
using System;
using System.Linq;
using System.Text;

namespace Valnenix.System
{
    public class ByteArray
    {
        private byte[] bytes;

        public ByteArray(int length)
        {
            bytes = new byte[length];
        }

        public ByteArray(byte fill, int length)
        {
            bytes = Enumerable.Repeat(fill, length).ToArray();
        }

        public ByteArray(byte[] initial)
        {
            bytes = (byte[])initial.Clone();
        }

        public int Length
        {
            get { return bytes.Length; }
        }

        public byte this[int index]
        {
            get { return bytes[index]; }
            set { bytes[index] = value; }
        }

        public void Append(byte[] data)
        {
            Append(data, data.Length);
        }

        public void Append(byte[] data, int count)
        {
            int start = bytes.Length;
            Array.Resize(ref bytes, start + count);
            Array.Copy(data, 0, bytes, start, count);
        }

        /// <summary>Copies data in at index, growing the buffer when it runs past the end.</summary>
        public void SetRange(int index, byte[] data)
        {
            if (index + data.Length > bytes.Length)
                Array.Resize(ref bytes, index + data.Length);
            Array.Copy(data, 0, bytes, index, data.Length);
        }

        public byte[] ToBytes()
        {
            return (byte[])bytes.Clone();
        }

        public byte[] Subbyte(int start, int length)
        {
            return Subbyte(bytes, start, length);
        }

        public static byte[] Concat(params byte[][] arrays)
        {
            return arrays.SelectMany(a => a).ToArray();
        }

        public static byte[] Subbyte(byte[] data, int start, int length)
        {
            byte[] result = new byte[length];
            Array.Copy(data, start, result, 0, length);
            return result;
        }

        public static byte[] FromHexString(string hex)
        {
            byte[] result = new byte[hex.Length / 2];
            for (int i = 0; i < result.Length; i++)
                result[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
            return result;
        }

        public static string ToHexString(byte[] data)
        {
            return ToHexString(data, 0, data.Length);
        }

        public static string ToHexString(byte[] data, int start, int length)
        {
            return BitConverter.ToString(data, start, length).Replace("-", "");
        }

        public static byte[] FromIA5String(string text)
        {
            return text.Select(c => (byte)c).ToArray();
        }

        public static string ToIA5String(byte[] data)
        {
            return ToIA5String(data, 0, data.Length);
        }

        /// <summary>Trailing padding (NUL, 0xFF, space) is trimmed.</summary>
        public static string ToIA5String(byte[] data, int start, int length)
        {
            return new string(data.Skip(start).Take(length).Select(b => (char)b).ToArray()).TrimEnd('\0', '\xFF', ' ');
        }

        /// <summary>A tachograph string: the first byte names the code page of the bytes after it.</summary>
        public static string ToString(byte[] data, int start, int length)
        {
            if (length < 1)
                return string.Empty;
            return TachographEncoding.GetEncoding(data[start]).GetString(data, start + 1, length - 1).TrimEnd('\0', ' ');
        }

        public static string ToBCDString(byte[] data, int start, int length)
        {
            StringBuilder text = new StringBuilder();
            for (int i = start; i < start + length; i++)
                text.Append(data[i] >> 4).Append(data[i] & 0x0F);
            return text.ToString();
        }

        public static byte[] FromUInt16(ushort value)
        {
            return new byte[] { (byte)(value >> 8), (byte)value };
        }

        public static ushort ToUInt16(byte[] data, int start)
        {
            return (ushort)(data[start] << 8 | data[start + 1]);
        }

        public static short ToInt16(byte[] data, int start)
        {
            return (short)ToUInt16(data, start);
        }

        public static byte[] FromUInt24(uint value)
        {
            return new byte[] { (byte)(value >> 16), (byte)(value >> 8), (byte)value };
        }

        public static int ToUInt24(byte[] data, int start)
        {
            return data[start] << 16 | data[start + 1] << 8 | data[start + 2];
        }

        public static byte[] FromLittleEndianUInt16(ushort value)
        {
            return new byte[] { (byte)value, (byte)(value >> 8) };
        }

        public static ushort ToLittleEndianUInt16(byte[] data, int start)
        {
            return (ushort)(data[start + 1] << 8 | data[start]);
        }

        public static byte[] FromTimeReal(TimeReal time)
        {
            uint s = time.Seconds;
            return new byte[] { (byte)(s >> 24), (byte)(s >> 16), (byte)(s >> 8), (byte)s };
        }

        public static TimeReal ToTimeReal(byte[] data, int start)
        {
            return new TimeReal((uint)(data[start] << 24 | data[start + 1] << 16 | data[start + 2] << 8 | data[start + 3]));
        }

        /// <summary>An FMS (SAE J1939) date: month, day in quarter days, year since 1985.</summary>
        public static DateTime ToFMSDate(byte[] data, int start)
        {
            return new DateTime(1985 + data[start + 2], data[start], Math.Max(1, data[start + 1] / 4));
        }

        /// <summary>An FMS (SAE J1939) time and date: seconds in quarters, minutes, hours, then the date.</summary>
        public static DateTime ToFMSDateTime(byte[] data, int start)
        {
            return ToFMSDate(data, start + 3).AddHours(data[start + 2]).AddMinutes(data[start + 1]).AddSeconds(data[start] / 4);
        }
    }
}
