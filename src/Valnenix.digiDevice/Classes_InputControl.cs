/*
 * Maps input and output flags, and their logging flags, to bits of a shared configuration array.
 * Digital inputs use byte 12, their log flags use byte 13, and the ignition flag is bit 5 of byte
 * 14. Digital outputs use byte 15, analogue inputs use byte 16, and the analogue log flags use
 * byte 17. The Input, Output, IgnitionInput and SupplyVoltage flags are active-low, reading true
 * when their bit is cleared, while every Log flag is active-high. As with the other wrappers, each
 * class holds the array by reference, writes it in place and returns it unchanged from ToBytes.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Bit n of byte 12 is Input n and bit n of byte 13 is LogInput n, counted from the least
    /// significant bit. The control classes count down from bit 7 instead. Bits 6 and 7 of both
    /// bytes are not exposed.
    /// </summary>
    public class DigitalInputControl
    {
        internal DigitalInputControl(ref byte[] data)
        {
            this.data = data;
        }

        public Bit Input0
        {
            // Example: data[12] = 0x3E has bits 1 to 5 set, so Input0 reads true and Input1 to
            // Input5 read false. With data[12] = 0x00, all six read true.
            get { return !((data[12] & (byte)(1 << 0)) == (byte)(1 << 0)); }
            // Setting true clears the bit and false sets it, so a written value reads back
            // unchanged, and the other bits of byte 12 keep their state.
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 0)) : (byte)(data[12] | (byte)(1 << 0)); }
        }

        public Bit Input1
        {
            get { return !((data[12] & (byte)(1 << 1)) == (byte)(1 << 1)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 1)) : (byte)(data[12] | (byte)(1 << 1)); }
        }

        public Bit Input2
        {
            get { return !((data[12] & (byte)(1 << 2)) == (byte)(1 << 2)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 2)) : (byte)(data[12] | (byte)(1 << 2)); }
        }

        public Bit Input3
        {
            get { return !((data[12] & (byte)(1 << 3)) == (byte)(1 << 3)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 3)) : (byte)(data[12] | (byte)(1 << 3)); }
        }

        public Bit Input4
        {
            get { return !((data[12] & (byte)(1 << 4)) == (byte)(1 << 4)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 4)) : (byte)(data[12] | (byte)(1 << 4)); }
        }

        public Bit Input5
        {
            get { return !((data[12] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 5)) : (byte)(data[12] | (byte)(1 << 5)); }
        }

        public Bit LogInput0
        {
            // Not inverted: a set bit in byte 13 reads as true, the opposite of the matching Input
            // flag in byte 12.
            get { return (data[13] & (byte)(1 << 0)) == (byte)(1 << 0); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 0)) : (byte)(data[13] & ~(byte)(1 << 0)); }
        }

        public Bit LogInput1
        {
            get { return (data[13] & (byte)(1 << 1)) == (byte)(1 << 1); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 1)) : (byte)(data[13] & ~(byte)(1 << 1)); }
        }

        public Bit LogInput2
        {
            get { return (data[13] & (byte)(1 << 2)) == (byte)(1 << 2); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 2)) : (byte)(data[13] & ~(byte)(1 << 2)); }
        }

        public Bit LogInput3
        {
            get { return (data[13] & (byte)(1 << 3)) == (byte)(1 << 3); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 3)) : (byte)(data[13] & ~(byte)(1 << 3)); }
        }

        public Bit LogInput4
        {
            get { return (data[13] & (byte)(1 << 4)) == (byte)(1 << 4); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 4)) : (byte)(data[13] & ~(byte)(1 << 4)); }
        }

        public Bit LogInput5
        {
            get { return (data[13] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 5)) : (byte)(data[13] & ~(byte)(1 << 5)); }
        }

        public Bit IgnitionInput
        {
            // Active-low like the input flags, but at bit 5 of byte 14. The rest of byte 14 is
            // left as it was.
            get { return !((data[14] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            set { data[14] = value ? (byte)(data[14] & ~(byte)(1 << 5)) : (byte)(data[14] | (byte)(1 << 5)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Reads and writes the same positions as the matching properties of DigitalInputControl. Two
    /// wrappers over one array therefore see each other's changes.
    /// </summary>
    public class DigitalInputControlS
    {
        internal DigitalInputControlS(ref byte[] data)
        {
            this.data = data;
        }

        public Bit Input5
        {
            get { return !((data[12] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            set { data[12] = value ? (byte)(data[12] & ~(byte)(1 << 5)) : (byte)(data[12] | (byte)(1 << 5)); }
        }

        public Bit LogInput5
        {
            get { return (data[13] & (byte)(1 << 5)) == (byte)(1 << 5); }
            set { data[13] = value ? (byte)(data[13] | (byte)(1 << 5)) : (byte)(data[13] & ~(byte)(1 << 5)); }
        }

        public Bit IgnitionInput
        {
            get { return !((data[14] & (byte)(1 << 5)) == (byte)(1 << 5)); }
            set { data[14] = value ? (byte)(data[14] & ~(byte)(1 << 5)) : (byte)(data[14] | (byte)(1 << 5)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Uses only bits 0 and 1 of byte 15, and both are active-low: a cleared bit reads true.
    /// </summary>
    public class DigitalOutputControl
    {
        internal DigitalOutputControl(ref byte[] data)
        {
            this.data = data;
        }

        public Bit Output0
        {
            get { return !((data[15] & (byte)(1 << 0)) == (byte)(1 << 0)); }
            set { data[15] = value ? (byte)(data[15] & ~(byte)(1 << 0)) : (byte)(data[15] | (byte)(1 << 0)); }
        }

        public Bit Output1
        {
            get { return !((data[15] & (byte)(1 << 1)) == (byte)(1 << 1)); }
            set { data[15] = value ? (byte)(data[15] & ~(byte)(1 << 1)) : (byte)(data[15] | (byte)(1 << 1)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// The Input0, Input1 and SupplyVoltage bits (0 to 2 of byte 16) are inverted, but the log bits
    /// 0 to 2 of byte 17 are not. Example: data[16] = 0x04 and data[17] = 0x04 read Input0 and
    /// Input1 as true, SupplyVoltage as false and LogSupplyVoltage as true.
    /// </summary>
    public class AnalogueInputControl
    {
        internal AnalogueInputControl(ref byte[] data)
        {
            this.data = data;
        }

        public Bit Input0
        {
            get { return !((data[16] & (byte)(1 << 0)) == (byte)(1 << 0)); }
            set { data[16] = value ? (byte)(data[16] & ~(byte)(1 << 0)) : (byte)(data[16] | (byte)(1 << 0)); }
        }

        public Bit Input1
        {
            get { return !((data[16] & (byte)(1 << 1)) == (byte)(1 << 1)); }
            set { data[16] = value ? (byte)(data[16] & ~(byte)(1 << 1)) : (byte)(data[16] | (byte)(1 << 1)); }
        }

        public Bit SupplyVoltage
        {
            get { return !((data[16] & (byte)(1 << 2)) == (byte)(1 << 2)); }
            set { data[16] = value ? (byte)(data[16] & ~(byte)(1 << 2)) : (byte)(data[16] | (byte)(1 << 2)); }
        }

        public Bit LogInput0
        {
            get { return (data[17] & (byte)(1 << 0)) == (byte)(1 << 0); }
            set { data[17] = value ? (byte)(data[17] | (byte)(1 << 0)) : (byte)(data[17] & ~(byte)(1 << 0)); }
        }

        public Bit LogInput1
        {
            get { return (data[17] & (byte)(1 << 1)) == (byte)(1 << 1); }
            set { data[17] = value ? (byte)(data[17] | (byte)(1 << 1)) : (byte)(data[17] & ~(byte)(1 << 1)); }
        }

        public Bit LogSupplyVoltage
        {
            get { return (data[17] & (byte)(1 << 2)) == (byte)(1 << 2); }
            set { data[17] = value ? (byte)(data[17] | (byte)(1 << 2)) : (byte)(data[17] & ~(byte)(1 << 2)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }

    /// <summary>
    /// Exposes only the supply-voltage pair, at bit 2 of bytes 16 and 17, with the same polarity as
    /// AnalogueInputControl.
    /// </summary>
    public class AnalogueInputControlS
    {
        internal AnalogueInputControlS(ref byte[] data)
        {
            this.data = data;
        }

        public Bit SupplyVoltage
        {
            get { return !((data[16] & (byte)(1 << 2)) == (byte)(1 << 2)); }
            set { data[16] = value ? (byte)(data[16] & ~(byte)(1 << 2)) : (byte)(data[16] | (byte)(1 << 2)); }
        }

        public Bit LogSupplyVoltage
        {
            get { return (data[17] & (byte)(1 << 2)) == (byte)(1 << 2); }
            set { data[17] = value ? (byte)(data[17] | (byte)(1 << 2)) : (byte)(data[17] & ~(byte)(1 << 2)); }
        }

        public byte[] ToBytes()
        {
            return data;
        }

        private byte[] data;
    }
}
