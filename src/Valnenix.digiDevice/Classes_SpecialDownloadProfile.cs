/*
 * Reads and writes fixed-layout records that begin at a caller-given offset inside a shared byte
 * array. A download profile holds a one-byte manufacturer code with a 4-byte field two bytes
 * later. A date range holds two consecutive 4-byte time values. Setters copy into the caller's
 * array in place, and ToBytes returns the whole array, not just the record.
 */
using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class SpecialDownloadProfile
    {
        /// <summary>
        /// index is where the record starts in data. Nothing checks that the record fits, so a bad
        /// offset throws only when a property is used.
        /// </summary>
        internal SpecialDownloadProfile(ref byte[] data, int index)
        {
            this.data = data;
            this.index = index;
        }

        public ManufacturerCode ManufacturerCode
        {
            get { return (ManufacturerCode)data[index]; }
            // Byte index + 1 is never read or written here; TREPs start at index + 2.
            set { data[index] = (byte)value; }
        }

        public byte[] TREPs
        {
            get { return ByteArray.Subbyte(data, index + 2, 4); }
            // Copies exactly four bytes into index + 2 through index + 5. A longer source has its
            // tail ignored, and a shorter one makes Array.Copy throw ArgumentException.
            set { Array.Copy(value, 0, data, index + 2, 4); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
        private int index;
    }

    public class DateRange
    {
        internal DateRange(ref byte[] data, int index)
        {
            this.data = data;
            this.index = index;
        }

        public TimeReal Start
        {
            get { return ByteArray.ToTimeReal(data, index); }
            // Start occupies index to index + 3 and End occupies index + 4 to index + 7. Only the
            // first four bytes produced by FromTimeReal are copied in.
            set { Array.Copy(ByteArray.FromTimeReal(value), 0, data, index, 4); }
        }

        public TimeReal End
        {
            get { return ByteArray.ToTimeReal(data, index + 4); }
            set { Array.Copy(ByteArray.FromTimeReal(value), 0, data, index + 4, 4); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
        private int index;
    }
}
