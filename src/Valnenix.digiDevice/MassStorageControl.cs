/*
 * Maps two flag bits of data[index] in a shared buffer to Bit properties, bit 7 (0x80) and bit 6
 * (0x40); each setter sets or clears only its own bit.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class MassStorageControl
    {
        internal MassStorageControl(ref byte[] data, int index)
        {
            this.data = data;

            this.index = index;
        }

        private byte[] data;

        private int index;
        
        public Bit Enabled
        {
            get
            {
                return (Bit)((data[index] & 0x80) == 0x80);
            }
            set
            {
                // The clear mask is 255 - 0x80 = 0x7F, because subtraction is evaluated before &.
                data[index] = (bool)value ?
                    (byte)(data[index] | 0x80) :
                    (byte)(data[index] & 255 - 0x80);
            }
        }
        
        public Bit NewFilesOnly
        {
            get
            {
                return (Bit)((data[index] & 0x40) == 0x40);
            }
            set
            {
                data[index] = (bool)value ?
                    (byte)(data[index] | 0x40) :
                    (byte)(data[index] & 255 - 0x40);
            }
        }

        /// <summary>
        /// Hands back the entire shared buffer, not just byte index.
        /// </summary>
        public byte[] ToBytes()
        {
            return this.data;
        }
    }
}
