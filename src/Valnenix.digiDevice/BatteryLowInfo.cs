using System;
using ObveRix.Utilities;
using System.Net.NetworkInformation;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Counts low-battery incidents. FirstEvent is the local time at which this object was created.
    /// </summary>
    internal class BatteryLowInfo
    {
        public BatteryLowInfo()
        {
            IncidentCount = 0;
            FirstEvent = DateTime.Now;
        }

        /// <summary>
        /// Возвращает или задает количество случаев
        /// </summary>
        public int IncidentCount { get; set; }
        /// <summary>
        /// Возвращает или задает дату первого случая низкого напряжения питания
        /// </summary>
        public DateTime FirstEvent { get; set; }
    }
}
