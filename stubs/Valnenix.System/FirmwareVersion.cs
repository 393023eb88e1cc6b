// Stand-in for Valnenix.System.FirmwareVersion: major.minor, edition letter and build of a firmware,
// as a device reports it ([major, minor, edition, build hi, build lo], the last three optional).
using System;

namespace Valnenix.System
{
    public class FirmwareVersion : IComparable<FirmwareVersion>
    {
        public FirmwareVersion(byte[] reply)
            : this(reply[0], reply[1], reply.Length > 2 ? (char)reply[2] : ' ', reply.Length > 4 ? ByteArray.ToUInt16(reply, 3) : (ushort)0)
        {
        }

        public FirmwareVersion(byte major, byte minor)
            : this(major, minor, ' ')
        {
        }

        public FirmwareVersion(byte major, byte minor, char edition)
            : this(major, minor, edition, 0)
        {
        }

        public FirmwareVersion(byte major, byte minor, char edition, ushort build)
        {
            Major = major;
            Minor = minor;
            Edition = edition;
            Build = build;
        }

        public byte Major { get; }
        public byte Minor { get; }
        public char Edition { get; }
        public ushort Build { get; }

        public bool IsEditionEqual(FirmwareVersion other)
        {
            return other != null && other.Edition == Edition;
        }

        /// <summary>Versions order by major, then minor; the edition is not a rank.</summary>
        public int CompareTo(FirmwareVersion other)
        {
            if (other is null)
                return 1;
            return Major != other.Major ? Major.CompareTo(other.Major) : Minor.CompareTo(other.Minor);
        }

        private static int Compare(FirmwareVersion a, FirmwareVersion b)
        {
            return a is null ? (b is null ? 0 : -1) : a.CompareTo(b);
        }

        public static bool operator >(FirmwareVersion a, FirmwareVersion b) { return Compare(a, b) > 0; }
        public static bool operator <(FirmwareVersion a, FirmwareVersion b) { return Compare(a, b) < 0; }
        public static bool operator >=(FirmwareVersion a, FirmwareVersion b) { return Compare(a, b) >= 0; }
        public static bool operator <=(FirmwareVersion a, FirmwareVersion b) { return Compare(a, b) <= 0; }

        public override string ToString()
        {
            return string.Format("{0}.{1:00}{2}", Major, Minor, Edition).TrimEnd() + (Build > 0 ? "." + Build : "");
        }
    }
}
