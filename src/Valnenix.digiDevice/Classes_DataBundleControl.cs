/*
 * Exposes single bits of a configuration byte array as named flags, with one wrapper class per
 * variant: the EX class uses byte 16, the H, FMSGPSMod, S and vTach classes use byte 4,
 * SensorControl uses byte 32 and FMSControl uses byte 64. Each constructor keeps a reference to
 * the caller's array rather than a copy. Every setter therefore writes straight into that shared
 * buffer, and ToBytes returns the same array with the changes in place. Getters mask one bit and
 * compare the result with the mask. Setters OR the mask in to set a bit and AND with its
 * complement to clear it, leaving the other seven bits alone. Bit positions count down from the
 * top, so 1 << 7 is the most significant bit.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class DataBundleControlEX
    {
        /// <summary>
        /// The array must reach at least byte 16 for this class, but nothing checks its length
        /// here. A shorter buffer throws IndexOutOfRangeException on the first property access, not
        /// at construction.
        /// </summary>
        internal DataBundleControlEX(ref byte[] data)
        {
            this.data = data;
        }

        public Bit GPS
        {
            // Example: data[16] = 0x90 has bits 7 and 4 set. It reads GPS and FMS as true, and
            // TachographMode, DriverDecisionData and Sensor as false.
            get { return (data[16] & (byte)(1 << 7)) == (byte)(1 << 7); }
            // Setting true on 0x10 gives 0x90, and setting false on 0x90 gives 0x10 again. The
            // casts back to byte are needed because C# bitwise operators on bytes produce int.
            set { data[16] = value ? (byte)(data[16] | (byte)(1 << 7)) : (byte)(data[16] & ~(byte)(1 << 7)); }
        }

        public Bit TachographMode
        {
            get { return (data[16] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[16] = value ? (byte)(data[16] | (byte)(1 << 6)) : (byte)(data[16] & ~(byte)(1 << 6)); }
        }

        public Bit DriverDecisionData
        {
            get { return (data[16] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[16] = value ? (byte)(data[16] | (byte)(1 << 5)) : (byte)(data[16] & ~(byte)(1 << 5)); }
        }

        public Bit FMS
        {
            get { return (data[16] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[16] = value ? (byte)(data[16] | (byte)(1 << 4)) : (byte)(data[16] & ~(byte)(1 << 4)); }
        }

        public Bit Sensor
        {
            get { return (data[16] & (byte)(1 << 3)) == (byte)(1 << 3); }
            set { data[16] = value ? (byte)(data[16] | (byte)(1 << 3)) : (byte)(data[16] & ~(byte)(1 << 3)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        /// <summary>
        /// This is the instance the caller passed in, shared with any other wrapper built over the
        /// same array.
        /// </summary>
        private byte[] data;
    }

    /// <summary>
    /// Uses the same layout as DataBundleControlS: bits 7, 6 and 5 of byte 4, with bit 5 inverted.
    /// The low five bits of byte 4 are not touched.
    /// </summary>
    public class DataBundleControlH
    {
        internal DataBundleControlH(ref byte[] data)
        {
            this.data = data;
        }

        public Bit TachographMode
        {
            get { return (data[4] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 7)) : (byte)(data[4] & ~(byte)(1 << 7)); }
        }

        public Bit DriverDecisionData
        {
            get { return (data[4] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 6)) : (byte)(data[4] & ~(byte)(1 << 6)); }
        }

        public Bit ReducedTachographMode
        {
            // Active-low: a cleared bit 5 reads as true. Example: data[4] = 0xC0 reads
            // TachographMode, DriverDecisionData and ReducedTachographMode all as true. With
            // data[4] = 0xE0, ReducedTachographMode reads false.
            get { return !((data[4] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            // Mirrors the other setters: true clears the bit and false sets it, so a value written
            // and read back comes out the same.
            set { data[4] = value ? (byte)(data[4] & ~(byte)(1 << 5)) : (byte)(data[4] | (byte)(1 << 5)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Here FMS is bit 7 and GPS is bit 6 of byte 4. In the EX layout, GPS is bit 7 and FMS is bit
    /// 4 of byte 16.
    /// </summary>
    public class DataBundleControlFMSGPSMod
    {
        internal DataBundleControlFMSGPSMod(ref byte[] data)
        {
            this.data = data;
        }

        public Bit FMS
        {
            get { return (data[4] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 7)) : (byte)(data[4] & ~(byte)(1 << 7)); }
        }

        public Bit GPS
        {
            get { return (data[4] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 6)) : (byte)(data[4] & ~(byte)(1 << 6)); }
        }

        public Bit FMSJourney
        {
            get { return (data[4] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 5)) : (byte)(data[4] & ~(byte)(1 << 5)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    public class DataBundleControlS
    {
        internal DataBundleControlS(ref byte[] data)
        {
            this.data = data;
        }

        public Bit TachographMode
        {
            get { return (data[4] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 7)) : (byte)(data[4] & ~(byte)(1 << 7)); }
        }

        public Bit DriverDecisionData
        {
            get { return (data[4] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 6)) : (byte)(data[4] & ~(byte)(1 << 6)); }
        }

        public Bit ReducedTachographMode
        {
            // Inverted the same way as DataBundleControlH.ReducedTachographMode, at the same
            // position.
            get { return !((data[4] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            set { data[4] = value ? (byte)(data[4] & ~(byte)(1 << 5)) : (byte)(data[4] | (byte)(1 << 5)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Bit 5 of byte 4 is skipped in this variant; GPS and Speed sit at bits 4 and 3. Bits 2 to 0
    /// are left untouched.
    /// </summary>
    public class DataBundleControlvTach
    {
        internal DataBundleControlvTach(ref byte[] data)
        {
            this.data = data;
        }

        public Bit TachographMode
        {
            get { return (data[4] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 7)) : (byte)(data[4] & ~(byte)(1 << 7)); }
        }

        public Bit DriverDecisionData
        {
            get { return (data[4] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 6)) : (byte)(data[4] & ~(byte)(1 << 6)); }
        }

        public Bit GPS
        {
            get { return (data[4] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 4)) : (byte)(data[4] & ~(byte)(1 << 4)); }
        }

        public Bit Speed
        {
            get { return (data[4] & (byte)(1 << 3)) == (byte)(1 << 3); }
            set { data[4] = value ? (byte)(data[4] | (byte)(1 << 3)) : (byte)(data[4] & ~(byte)(1 << 3)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Holds seven flags in byte 32, using bits 7 down to 1. Bit 0 is never read or changed, and
    /// the buffer needs at least 33 bytes.
    /// </summary>
    public class SensorControl
    {
        internal SensorControl(ref byte[] data)
        {
            this.data = data;
        }

        public Bit Switch0
        {
            // Example: data[32] = 0xF0 turns on Switch0 to Switch3 and leaves Analogue0, Analogue1
            // and Accelerometer false. Adding 0x02 would also turn on Accelerometer.
            get { return (data[32] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 7)) : (byte)(data[32] & ~(byte)(1 << 7)); }
        }

        public Bit Switch1
        {
            get { return (data[32] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 6)) : (byte)(data[32] & ~(byte)(1 << 6)); }
        }

        public Bit Switch2
        {
            get { return (data[32] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 5)) : (byte)(data[32] & ~(byte)(1 << 5)); }
        }

        public Bit Switch3
        {
            get { return (data[32] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 4)) : (byte)(data[32] & ~(byte)(1 << 4)); }
        }

        public Bit Analogue0
        {
            get { return (data[32] & (byte)(1 << 3)) == (byte)(1 << 3); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 3)) : (byte)(data[32] & ~(byte)(1 << 3)); }
        }

        public Bit Analogue1
        {
            get { return (data[32] & (byte)(1 << 2)) == (byte)(1 << 2); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 2)) : (byte)(data[32] & ~(byte)(1 << 2)); }
        }

        public Bit Accelerometer
        {
            get { return (data[32] & (byte)(1 << 1)) == (byte)(1 << 1); }
            set { data[32] = value ? (byte)(data[32] | (byte)(1 << 1)) : (byte)(data[32] & ~(byte)(1 << 1)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Holds two flags in the top bits of byte 64, so the array must be at least 65 bytes long
    /// before either property is used.
    /// </summary>
    public class FMSControl
    {
        internal FMSControl(ref byte[] data)
        {
            this.data = data;
        }

        public Bit InJourney
        {
            get { return (data[64] & (byte)(1 << 7)) == (byte)(1 << 7); }
            set { data[64] = value ? (byte)(data[64] | (byte)(1 << 7)) : (byte)(data[64] & ~(byte)(1 << 7)); }
        }

        public Bit OnChange
        {
            get { return (data[64] & (byte)(1 << 6)) == (byte)(1 << 6); }
            set { data[64] = value ? (byte)(data[64] | (byte)(1 << 6)) : (byte)(data[64] & ~(byte)(1 << 6)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }
}
