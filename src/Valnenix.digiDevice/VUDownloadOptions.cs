/*
 * Holds three four-byte option sets (Latest, All, Custom), a five-byte Special block and an
 * eight-byte date range, each also exposed as raw bytes. Reading a Bytes property serialises the
 * current object. Assigning one builds a new object from the array, so references obtained earlier
 * from Latest, All, Custom or DownloadDateRange no longer reflect the stored settings.
 */
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class VUDownloadOptions
    {
        public enum TREP02 : int
        {
            Off = 0x00,
            DateRange = 0xFC,
            VULast = 0xFD,
            Since = 0xFE,
            All = 0xFF,
        }

        public class Options
        {
            internal Options()
            {
                this.TREP01 = true;
            }

            /// <summary>
            /// Needs at least four bytes: b[0] is the TREP02 mode and b[1] to b[3] fill TREP03 to
            /// TREP05; extra bytes are ignored, and TREP02 takes the raw byte even if no member
            /// matches.
            /// </summary>
            internal Options(byte[] b)
            {
                this.TREP01 = true;
                this.TREP02 = (TREP02)b[0];
                this.TREP03 = b[1];
                this.TREP04 = b[2];
                this.TREP05 = b[3];
            }

            /// <summary>
            /// Always true and not part of ToBytes, so it never changes through a byte round trip.
            /// </summary>
            public Bit TREP01 { get; private set; }
            public TREP02 TREP02 { get; set; }
            public Bit TREP03 { get; set; }
            public Bit TREP04 { get; set; }
            public Bit TREP05 { get; set; }

            internal byte[] ToBytes()
            {
                // Same order the byte constructor reads, so ToBytes and Options(byte[]) round-trip
                // TREP02 to TREP05.
                return new byte[] { (byte)TREP02, TREP03, TREP04, TREP05 };
            }
        }

        public class DateRange
        {
            internal DateRange()
            {
            }

            /// <summary>
            /// Start is read from offset 0 and End from offset 4, so the array needs at least eight
            /// bytes.
            /// </summary>
            internal DateRange(byte[] b)
            {
                this.Start = ByteArray.ToTimeReal(b, 0);
                this.End = ByteArray.ToTimeReal(b, 4);
            }

            public TimeReal Start { get; set; }
            public TimeReal End { get; set; }

            internal byte[] ToBytes()
            {
                var b = new ByteArray(8);
                b.SetRange(0, ByteArray.FromTimeReal(Start));
                b.SetRange(4, ByteArray.FromTimeReal(End));

                return b.ToBytes();
            }
        }

        private Options latest;
        private Options all;
        private Options custom;
        private byte[] tachoSpecific;
        private DateRange dateRange;

        internal VUDownloadOptions()
        {
            Latest = new Options();
            All = new Options();
            Custom = new Options();
            // Five zero bytes by default; the setter stores the array reference as given, so later
            // changes the caller makes to that array show up here.
            Special = new byte[5];
            DownloadDateRange = new DateRange();
        }

        /// <summary>
        /// Latest Download settings, read-only
        /// </summary>
        public Options Latest
        {
            get { return latest; }
            private set { latest = value; }
        }

        public byte[] LatestBytes
        {
            get { return latest.ToBytes(); }
            // Replaces the Options object rather than updating it.
            set { latest = new Options(value); }
        }

        /// <summary>
        /// All download settings, read-only
        /// </summary>
        public Options All
        {
            get { return all; }
            private set { all = value; }
        }

        public byte[] AllBytes
        {
            get { return all.ToBytes(); }
            set { all = new Options(value); }
        }

        /// <summary>
        /// Tachograph custom download settings.
        /// </summary>
        public Options Custom
        {
            get { return custom; }
            private set { custom = value; }
        }

        public byte[] CustomBytes
        {
            get { return custom.ToBytes(); }
            set { custom = new Options(value); }
        }

        public byte[] Special
        {
            get { return tachoSpecific; }
            set { tachoSpecific = value; }
        }

        public DateRange DownloadDateRange
        {
            get { return dateRange; }
            private set { dateRange = value; }
        }

        public byte[] DownloadDateRangeBytes
        {
            get { return dateRange.ToBytes(); }
            set { dateRange = new DateRange(value); }
        }
    }
}
