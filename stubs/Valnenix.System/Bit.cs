// Stand-in for Valnenix.System.Bit: a single bit that converts to and from bool and byte.
namespace Valnenix.System
{
    public struct Bit
    {
        private readonly bool value;

        private Bit(bool value)
        {
            this.value = value;
        }

        public static implicit operator Bit(bool value) { return new Bit(value); }
        public static implicit operator bool(Bit bit) { return bit.value; }
        public static implicit operator Bit(byte value) { return new Bit(value != 0); }
        public static implicit operator byte(Bit bit) { return bit.value ? (byte)1 : (byte)0; }

        public override string ToString()
        {
            return value ? "1" : "0";
        }
    }
}
