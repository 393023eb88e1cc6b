/*
 * Names individual feature bits of a shared byte array, with one class per variant: the EX class
 * spans bytes 0 and 1, while the H and FMSGPSMod classes use byte 0 only. Like the other control
 * wrappers, each class holds the caller's array by reference and changes single bits in place with
 * OR and AND-NOT masks. ToBytes returns that same array. The same bit position names a different
 * feature in each class; for example, bit 7 of byte 0 is CANC, AccessPoint or FMS.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class FeatureControlEX
    {
        internal FeatureControlEX(ref byte[] data)
        {
            this.data = data;
        }


        /// <summary>
        /// Byte 0 holds eight flags, from CANC at bit 7 down to Button at bit 0. Byte 1 holds four
        /// more in its top bits.
        /// </summary>
        public Bit CANC
        {
            // Example: data[0] = 0x48 reads FMS (bit 6) and GPS (bit 3) as true and the other six
            // byte-0 flags as false.
            get { return (data[0] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 7)) : (byte)(data[0] & ~(byte)(1 << 7)); }
        }

        public Bit FMS
        {
            get { return (data[0] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 6)) : (byte)(data[0] & ~(byte)(1 << 6)); }
        }

        public Bit Kline
        {
            get { return (data[0] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 5)) : (byte)(data[0] & ~(byte)(1 << 5)); }
        }

        public Bit D8
        {
            get { return (data[0] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 4)) : (byte)(data[0] & ~(byte)(1 << 4)); }
        }

        public Bit GPS
        {
            get { return (data[0] & (byte)(1 << 3)) == (byte)(1 << 3); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 3)) : (byte)(data[0] & ~(byte)(1 << 3)); }
        }

        public Bit Sensor
        {
            get { return (data[0] & (byte)(1 << 2)) == (byte)(1 << 2); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 2)) : (byte)(data[0] & ~(byte)(1 << 2)); }
        }

        public Bit Bluetooth
        {
            get { return (data[0] & (byte)(1 << 1)) == (byte)(1 << 1); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 1)) : (byte)(data[0] & ~(byte)(1 << 1)); }
        }

        public Bit Button
        {
            get { return (data[0] & (byte)(1 << 0)) == (byte)(1 << 0); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 0)) : (byte)(data[0] & ~(byte)(1 << 0)); }
        }

        /// <summary>
        /// Tachograph through Upload take bits 7 to 4 of byte 1. The low four bits of byte 1 are
        /// not exposed by this class.
        /// </summary>
        public Bit Tachograph
        {
            get { return (data[1] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[1] = value ? (byte)(data[1] | (byte)(1 << 7)) : (byte)(data[1] & ~(byte)(1 << 7)); }
        }

        public Bit Authentication
        {
            get { return (data[1] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[1] = value ? (byte)(data[1] | (byte)(1 << 6)) : (byte)(data[1] & ~(byte)(1 << 6)); }
        }

        public Bit Download
        {
            get { return (data[1] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[1] = value ? (byte)(data[1] | (byte)(1 << 5)) : (byte)(data[1] & ~(byte)(1 << 5)); }
        }

        public Bit Upload
        {
            get { return (data[1] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[1] = value ? (byte)(data[1] | (byte)(1 << 4)) : (byte)(data[1] & ~(byte)(1 << 4)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Bit 6 of byte 0 is skipped; AccessPoint, Tachograph and Bluetooth use bits 7, 5 and 4. All
    /// three are active-high.
    /// </summary>
    public class FeatureControlH
    {
        internal FeatureControlH(ref byte[] data)
        {
            this.data = data;
        }

        public Bit AccessPoint
        {
            get { return (data[0] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 7)) : (byte)(data[0] & ~(byte)(1 << 7)); }
        }

        public Bit Tachograph
        {
            get { return (data[0] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 5)) : (byte)(data[0] & ~(byte)(1 << 5)); }
        }

        public Bit Bluetooth
        {
            get { return (data[0] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 4)) : (byte)(data[0] & ~(byte)(1 << 4)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        /// <summary>
        /// readonly only stops the field from being pointed at another array. The setters still
        /// change the contents of the shared array.
        /// </summary>
        private readonly byte[] data;
    }

    /// <summary>
    /// Uses only bits 7 and 6 of byte 0. The remaining six bits pass through unchanged.
    /// </summary>
    public class FeatureControlFMSGPSMod
    {
        internal FeatureControlFMSGPSMod(ref byte[] data)
        {
            this.data = data;
        }

        public Bit FMS
        {
            get { return (data[0] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 7)) : (byte)(data[0] & ~(byte)(1 << 7)); }
        }

        public Bit GPS
        {
            get { return (data[0] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[0] = value ? (byte)(data[0] | (byte)(1 << 6)) : (byte)(data[0] & ~(byte)(1 << 6)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private readonly byte[] data;
    }
}
