/*
 * Groups per-slot card and driver details; PollKLineInfo creates both SlotInfo objects up front,
 * so Slot1 and Slot2 are non-null on a new instance unless replaced.
 */
using System;

namespace Valnenix.digiDevice
{
    public class SlotInfo
    {
        public SlotInfo()
        {
        }

        public CardPresent CardPresent { get; set; }
        public string CardNumber { get; set; }
        public string DriverFirstNames { get; set; }
        public string DriverSurname { get; set; }
        public DateTime DriverCardExpiryDate { get; set; }
        public DateTime DriverNextDownloadDue { get; set; }
    }

    public class PollKLineInfo
    {
        public SlotInfo Slot1 { get; set; } = new SlotInfo();
        public SlotInfo Slot2 { get; set; } = new SlotInfo();
    }
}
