/*
 * Packs two 4-bit values into one byte of a shared array: Short in the high nibble and Long in the
 * low nibble. EX uses byte 72 and FMSGPSMod uses byte 17. A nibble of 0xF reads back as a fixed
 * default instead of 15: 2 for Short and 5 for Long.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class IdleTimesEX
    {
        internal IdleTimesEX(ref byte[] data)
        {
            this.data = data;
        }

        public uint Short
        {
            // Example: data[72] = 0x3A reads Short as 3 and Long as 10, and 0xFF reads Short as 2
            // and Long as 5. Writing 15 to Short therefore reads back as 2.
            get { uint s = (uint)(data[72] >> 4); return s == 0xF ? 2 : s; }
            // The other nibble is kept, and the new value is masked to 4 bits so the addition
            // cannot carry into it. Values above 15 wrap, so writing 18 stores 2.
            set { data[72] = (byte)((data[72] & ~0xF0) + ((value & 0x0F) << 4)); }
        }

        public uint Long
        {
            get { uint s = (uint)(data[72] & 0xF); return s == 0xF ? 5 : s; }
            set { data[72] = (byte)((data[72] & ~0x0F) + (value & 0x0F)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    public class IdleTimesFMSGPSMod
    {
        internal IdleTimesFMSGPSMod(ref byte[] data)
        {
            this.data = data;
        }

        public uint Short
        {
            get { uint s = (uint)(data[17] >> 4); return s == 0xF ? 2 : s; }
            set { data[17] = (byte)((data[17] & ~0xF0) + ((value & 0x0F) << 4)); }
        }

        public uint Long
        {
            get { uint s = (uint)(data[17] & 0xF); return s == 0xF ? 5 : s; }
            set { data[17] = (byte)((data[17] & ~0x0F) + (value & 0x0F)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }
}
