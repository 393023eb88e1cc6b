// Stand-in for Valnenix.System.TimeReal: the tachograph time, seconds since 1970-01-01 00:00 UTC.
using System;

namespace Valnenix.System
{
    public struct TimeReal : IComparable<TimeReal>
    {
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        public static readonly TimeReal MinValue = new TimeReal(0);

        public TimeReal(uint seconds)
        {
            Seconds = seconds;
        }

        public uint Seconds { get; }

        public TimeReal Date
        {
            get { return new TimeReal(Seconds - Seconds % 86400); }
        }

        public TimeReal AddDays(double days)
        {
            return new TimeReal((uint)(Seconds + days * 86400));
        }

        /// <summary>The later of the two times.</summary>
        public static TimeReal Last(TimeReal a, TimeReal b)
        {
            return a >= b ? a : b;
        }

        /// <summary>The earlier of the two times.</summary>
        public static TimeReal First(TimeReal a, TimeReal b)
        {
            return a <= b ? a : b;
        }

        /// <summary>A local time is taken to UTC first; an unspecified one is taken as UTC.</summary>
        public static explicit operator TimeReal(DateTime value)
        {
            if (value.Kind == DateTimeKind.Local)
                value = value.ToUniversalTime();
            return new TimeReal((uint)Math.Max(0, (value.Ticks - Epoch.Ticks) / TimeSpan.TicksPerSecond));
        }

        public static explicit operator DateTime(TimeReal value)
        {
            return Epoch.AddSeconds(value.Seconds);
        }

        public int CompareTo(TimeReal other) { return Seconds.CompareTo(other.Seconds); }
        public override bool Equals(object obj) { return obj is TimeReal other && other.Seconds == Seconds; }
        public override int GetHashCode() { return Seconds.GetHashCode(); }
        public static bool operator ==(TimeReal a, TimeReal b) { return a.Seconds == b.Seconds; }
        public static bool operator !=(TimeReal a, TimeReal b) { return a.Seconds != b.Seconds; }
        public static bool operator <(TimeReal a, TimeReal b) { return a.Seconds < b.Seconds; }
        public static bool operator >(TimeReal a, TimeReal b) { return a.Seconds > b.Seconds; }
        public static bool operator <=(TimeReal a, TimeReal b) { return a.Seconds <= b.Seconds; }
        public static bool operator >=(TimeReal a, TimeReal b) { return a.Seconds >= b.Seconds; }

        public override string ToString()
        {
            return ((DateTime)this).ToString("yyyy-MM-dd HH:mm:ss");
        }
    }
}
