/*
 * Builds a report-ready copy of a driver shift. The constructor copies the shift's ferry flag,
 * start and end times and distance, and turns each minute total into a string via
 * Utilities.GetMinsAsHoursAndMins. It also converts every tacho record of the shift into a
 * ReportTachoRecord. A freshly generated Shiftid is handed to each child record, so the records
 * can be linked back to this shift.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Valvatec.SmartanalysisD.UploadClient.Library;

namespace Valvatec.SmartanalysisD.UploadClient.ReportData
{
    public class ReportShift
    {
        public ReportShift(Smartanalysis.Dtco.BusinessObjects.DriverShift shift)
        {
            this.IsFerryCrossingInShift = shift.IsFerryCrossingInShift;
            this.ShiftStart = (DateTime)shift.ShiftStartTime;
            this.ShiftEnd = (DateTime)shift.ShiftEndTime;
            this.TotalDistance = shift.TotalDistance;
            this.TotalDriveFormated = Utilities.GetMinsAsHoursAndMins(shift.TotalDriveMinutes);
            this.TotalPOAFormated = Utilities.GetMinsAsHoursAndMins(shift.TotalPOAMinutes);
            this.TotalRestFormated = Utilities.GetMinsAsHoursAndMins(shift.TotalRestMinutes);
            this.TotalWorkFormated = Utilities.GetMinsAsHoursAndMins(shift.TotalWorkMinutes);
            // This must be set before the tacho records are built below, since each record
            // captures it; otherwise every record would carry Guid.Empty.
            this.Shiftid = Guid.NewGuid();

            this.TachoRecords = new List<ReportTachoRecord>();
            this.TachoRecords.AddRange(shift.TachoRecords.Select(t => new ReportTachoRecord(t, this.Shiftid)));
        }

        public bool IsFerryCrossingInShift { get; set; }

        public DateTime ShiftStart { get; set; }

        public DateTime ShiftEnd { get; set; }

        public int TotalDistance { get; set; }

        public string TotalDriveFormated { get; set; }

        public string TotalPOAFormated { get; set; }

        public string TotalRestFormated { get; set; }

        public string TotalWorkFormated { get; set; }

        public List<ReportTachoRecord> TachoRecords { get; set; }

        public Guid Shiftid { get; set; }
    }
}
