/*
 * Views bytes after index in a shared buffer: index + 1 holds a TREP02 value and index + 2 to
 * index + 5 hold four TREP bytes. Byte index itself is not read or written here.
 */
using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class StandardDownloadProfile
    {
        internal StandardDownloadProfile(ref byte[] data, int index)
        {
            this.data = data;

            this.index = index;
        }

        private byte[] data;

        private int index;
        
        public VUDownloadOptions.TREP02 Trep02
        {
            get
            {
                return (VUDownloadOptions.TREP02)data[index + 1];
            }
            set
            {
                data[index + 1] = (byte)value;
            }
        }
        
        public byte[] TREPs
        {
            get
            {
                return ByteArray.Subbyte(data, index + 2, 4);
            }
            set
            {
                // Copies exactly four bytes; Array.Copy throws ArgumentException if value has
                // fewer.
                Array.Copy(value, 0, data, index + 2, 4);
            }
        }

        public byte[] ToBytes()
        {
            return this.data;
        }
    }
}
