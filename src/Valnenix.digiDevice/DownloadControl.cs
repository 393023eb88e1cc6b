/*
 * Exposes three flag bits of data[index] in a shared configuration buffer as Bit properties: bit 7
 * (0x80), bit 6 (0x40) and bit 5 (0x20). Each setter sets or clears only its own bit.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class DownloadControl
    {
        /// <summary>
        /// Stores a reference to the caller's array, not a copy, so every setter changes the
        /// caller's buffer directly.
        /// </summary>
        internal DownloadControl(ref byte[] data, int index)
        {
            this.data = data;

            this.index = index;
        }

        private byte[] data;

        private int index;
        
        public Bit Standard
        {
            get
            {
                return (Bit)((data[index] & 0x80) == 0x80);
            }
            set
            {
                // Subtraction binds tighter than &, so the clear mask is 255 - 0x80 = 0x7F, which
                // drops only bit 7.
                data[index] = (bool)value ?
                    (byte)(data[index] | 0x80) :
                    (byte)(data[index] & 255 - 0x80);
            }
        }

        public Bit Special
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

        public Bit DriverCard
        {
            get
            {
                return (Bit)((data[index] & 0x20) == 0x20);
            }
            set
            {
                data[index] = (bool)value ?
                    (byte)(data[index] | 0x20) :
                    (byte)(data[index] & 255 - 0x20);
            }
        }

        /// <summary>
        /// Returns the whole buffer, not just the byte at index.
        /// </summary>
        public byte[] ToBytes()
        {
            return this.data;
        }
    }
}
