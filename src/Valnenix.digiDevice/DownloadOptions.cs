/*
 * Carries download choices: Overview and TechnicalData always read true, Activities holds a byte
 * such as an ActivitiesOptions value, and StartDate and EndDate bound a date-range download.
 */
using System;

using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class DownloadOptions
    {
        /// <summary>
        /// Every value fits in a byte, so a cast member can be stored in Activities.
        /// </summary>
        public enum ActivitiesOptions : int
        {
            Off = 0,
            DateRange = 0xFC,
            SinceLast = 0xFD,
            All = 0xFF,
        }

        public bool Overview
        {
            get
            {
                return true;
            }
        }
        public Byte Activities { get; set; }
        public bool EventsFaults { get; set; }

        public bool DetailedSpeed { get; set; }
        public bool ExtendedSpeed { get; set; }

        public bool TechnicalData
        {
            get
            {
                return true;
            }
        }

        public TimeReal StartDate { get; set; }
        public TimeReal EndDate { get; set; }
    }
}
