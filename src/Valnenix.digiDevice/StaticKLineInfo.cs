/*
 * Plain data holder with no behaviour: a manufacturer code, tachograph version and generation
 * flag, vu name, part and software numbers, VIN, RMS and VRN strings, and next download and
 * calibration dates.
 */
using System;

namespace Valnenix.digiDevice
{
    public class StaticKLineInfo
    {
        public StaticKLineInfo()
        {
        }

        public ManufacturerCode ManufacturerCode { get; set; }
        public decimal TachographVersion { get; set; }
        public bool TachographGen2 { get; set; }
        public string vuManufacturerName { get; set; }
        public string vuPartNumber { get; set; }
        public string vuSoftwareNumber { get; set; }
        public string VIN { get; set; }
        public string RMS { get; set; }
        public string VRN { get; set; }
        public DateTime NextDownloadDate { get; set; }
        public DateTime NextCalibrationDate { get; set; }
    }
}
