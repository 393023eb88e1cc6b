/*
 * Converts tacho records and their activity changes into flat report objects. ReportTachoRecord
 * copies a record's times, odometer readings and registration, formats its minute totals, and
 * builds one ReportActivityInfo per activity change. It passes its own new TachoRecordID to each
 * activity, so each activity points to its parent, just as the record points to its shift through
 * the ShiftId it is given. ReportActivityInfo copies the change's fields, adds string forms of its
 * enum values, and stores a symbol image as PNG bytes. ReportAnalysisMessage is a separate plain
 * holder of a time, a type and a description.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Valvatec.Smartanalysis.Dtco.BusinessObjects;
using Valvatec.SmartanalysisD.UploadClient.Library;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using System.IO;

namespace Valvatec.SmartanalysisD.UploadClient.ReportData
{
    public class ReportTachoRecord
    {
        /// <summary>
        /// The parameterless constructor leaves every property at its default, including a null
        /// Activities list.
        /// </summary>
        public ReportTachoRecord() { }
        public ReportTachoRecord(TachoRecord tachoRecord, Guid shiftId)
        {
            this.DrivingDateTime = tachoRecord.DrivingDateTime;
            // The casts to DateTime throw if the source time is missing, so every record passed in
            // must have start and end times set.
            this.EndTime = (DateTime)tachoRecord.EndTime;
            this.FerryCrossing = tachoRecord.FerryCrossing;
            this.OdoFinish = tachoRecord.OdoFinish;
            this.OdoStart = tachoRecord.OdoStart;
            this.Registration = tachoRecord.Registration;
            this.ShiftId = shiftId;
            this.StartTime = (DateTime)tachoRecord.StartTime;
            // This must be assigned before the activities are built at the end, since each
            // ReportActivityInfo captures this value; setting it later would give every activity
            // Guid.Empty.
            this.TachoRecordID = Guid.NewGuid();
            this.TotalDriveFormatted = Utilities.GetMinsAsHoursAndMins(tachoRecord.TotalDriveMinutes);
            this.TotalPOAFormatted = Utilities.GetMinsAsHoursAndMins(tachoRecord.TotalPoaMinutes);
            this.TotalRestFormatted = Utilities.GetMinsAsHoursAndMins(tachoRecord.TotalRestMinutes);
            this.TotalWorkFormatted = Utilities.GetMinsAsHoursAndMins(tachoRecord.TotalWorkMinutes);

            this.Activities = new List<ReportActivityInfo>();
            // WDT adds only work and drive minutes, while Total adds all four categories; for
            // example, 120 work, 270 drive, 45 POA and 60 rest give a WDT of 390 and a Total of
            // 495.
            int WDT = tachoRecord.TotalWorkMinutes + tachoRecord.TotalDriveMinutes;
            int Total = tachoRecord.TotalDriveMinutes + tachoRecord.TotalPoaMinutes + tachoRecord.TotalRestMinutes + tachoRecord.TotalWorkMinutes;
            this.WDTTotalFormatted = Utilities.GetMinsAsHoursAndMins(WDT);
            this.TotalTimeFormatted = Utilities.GetMinsAsHoursAndMins(Total);
            // One ReportActivityInfo is created per activity change, in source order.
            this.Activities.AddRange(tachoRecord.ActivityChangeInfos.Select(a => new ReportActivityInfo(a, TachoRecordID)));
        }

        public DateTime DrivingDateTime { get; set; }

        public string Registration { get; set; }

        public DateTime StartTime { get; set; }

        public DateTime EndTime { get; set; }

        public int OdoStart { get; set; }

        public int OdoFinish { get; set; }

        public bool FerryCrossing { get; set; }

        public string TotalWorkFormatted { get; set; }

        public string TotalPOAFormatted { get; set; }

        public string TotalDriveFormatted { get; set; }

        public string TotalRestFormatted { get; set; }

        public string WDTTotalFormatted { get; set; }

        public string TotalTimeFormatted { get; set; }

        public Guid ShiftId { get; set; }

        public Guid TachoRecordID { get; set; }

        public List<ReportActivityInfo> Activities { get; set; }

    }

    /// <summary>
    /// Flattened copy of one activity change for reporting, with each enum kept both as a value and
    /// as its ToString name, and with a symbol image chosen by activity type.
    /// </summary>
    public class ReportActivityInfo
    {
        public DigitalTachograph.Entities.ActivityChangeInfo.ActivityType Activity { get; set; }
        public string ActivityString { get; set; }
        public long ActivityChangeInfoId { get; set; }
        public string ActivityCode { get; set; }
        public long CardId { get; set; }
        public DigitalTachograph.Entities.ActivityChangeInfo.CardStatusInfo CardStatus { get; set; }
        public string CardStatusString { get; set; }
        public DateTime CreatedDate { get; set; }
        public int DailyRecordDailyPresenceCounter { get; set; }
        public DigitalTachograph.Entities.ActivityChangeInfo.DrivingStatusInfo DrivingStatus { get; set; }
        public string DrivingStatusString { get; set; }
        public int DurationMinutes { get; set; }
        public DateTime FinishTime { get; set; }
        public bool IsOutOfScope { get; set; }
        public DigitalTachograph.Entities.ActivityChangeInfo.SlotInfo Slot { get; set; }
        public string SlotString { get; set; }
        public DateTime TimeOfChange { get; set; }
        public Guid TachoRecordId { get; set; }
        public byte[] ActivityImage { get; set; }

        /// <summary>
        /// The image is picked first and the fields are copied afterwards; the image choice depends
        /// only on the Activity value.
        /// </summary>
        public ReportActivityInfo(ActivityChangeInfo activityChangeInfo, Guid tachorecordId)
        {
            // The stream receives at most one PNG encoding, and ToArray copies its bytes out
            // before the stream is disposed.
            using (MemoryStream ms = new MemoryStream())
            {
                switch (activityChangeInfo.Activity)
                {
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.AVAILABILITY:
                        Properties.Resources.TachoSymbol_POA_16.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                        this.ActivityImage = ms.ToArray();
                        break;
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.DRIVING:
                        Properties.Resources.TachoSymbol_Drive_16.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                        this.ActivityImage = ms.ToArray();
                        break;
                    // These four activity types all share the rest symbol.
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.NOT_DEFINED:
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.REST:
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.RESERVED:
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.ERROR_INDICATION:
                        Properties.Resources.TachoSymbols_Rest_16.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                        this.ActivityImage = ms.ToArray();
                        break;
                    case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.WORK:
                        Properties.Resources.TachoSymbols_Work_16.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                        this.ActivityImage = ms.ToArray();
                        break;
                    // Any other activity value leaves ActivityImage null.
                    default:
                        break;
                }
            }

            this.Activity = activityChangeInfo.Activity;
            // ToString on an enum gives the member name, for example DRIVING for a driving
            // activity; the same holds for the card status, driving status and slot strings below.
            this.ActivityString = activityChangeInfo.Activity.ToString();
            this.ActivityChangeInfoId = activityChangeInfo.ActivityChangeInfoId;
            this.ActivityCode = activityChangeInfo.ActivityCode;
            // A missing card id is stored as -1, so consumers must treat -1 as meaning no card.
            this.CardId = activityChangeInfo.CardId.HasValue ? activityChangeInfo.CardId.Value : -1;
            this.CardStatus = activityChangeInfo.CardStatus;
            this.CardStatusString = activityChangeInfo.CardStatus.ToString();
            this.CreatedDate = activityChangeInfo.CreatedDate;
            this.DailyRecordDailyPresenceCounter = activityChangeInfo.DailyRecordDailyPresenceCounter;
            this.DrivingStatus = activityChangeInfo.DrivingStatus;
            this.DrivingStatusString = activityChangeInfo.DrivingStatus.ToString();
            this.DurationMinutes = activityChangeInfo.DurationMinutes;
            this.FinishTime = activityChangeInfo.FinishTime;
            this.IsOutOfScope = activityChangeInfo.IsOutOfScope;
            this.Slot = activityChangeInfo.Slot;
            this.SlotString = activityChangeInfo.Slot.ToString();
            this.TimeOfChange = activityChangeInfo.TimeOfChange;


            // Ties this activity to the record whose constructor created it.
            this.TachoRecordId = tachorecordId;

        }
    }

    /// <summary>
    /// A plain message holder with no constructor logic; all of its properties start at their
    /// defaults.
    /// </summary>
    public class ReportAnalysisMessage
    {
        public DateTime DateTime { get; set; }
        public string MessageType { get; set; }
        public string Description { get; set; }
    }
}
