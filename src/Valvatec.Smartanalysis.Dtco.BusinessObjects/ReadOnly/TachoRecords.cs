/*
 * Splits a shift's activity into one record per vehicle and gives each record its totals.
 * FromShift keeps only the periods with the card inserted and cuts each one at any vehicle
 * record's first or last use that falls inside it. Each piece goes to the vehicle whose use covers
 * its start, and consecutive pieces of the same vehicle join into one TachoRecord. The list-level
 * NewTachoRecords overloads collect the records of all shifts and can then set the new-vehicle
 * flag and journey type on those same objects, which the shifts also hold.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;
using EntityActivity = Valvatec.DigitalTachograph.Entities.ActivityChangeInfo;

namespace Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly
{
	/// <summary>
	/// The part of a shift spent in one vehicle, matched to the card's vehicle record by its
	/// first and last use. Times are UTC.
	/// </summary>
	public class TachoRecord
	{
		/// <summary>
		/// Shared by every record in the process; Interlocked.Increment gives each new record the
		/// next number, counting from 1, even when records are built on several threads.
		/// </summary>
		private static long sLastCnum;

		internal TachoRecord(List<ActivityChangeInfo> periods, CardVehicleRecord vehicle, List<SpecificConditionRecord> conditions)
		{
			Cnum = Interlocked.Increment(ref sLastCnum);
			ActivityChangeInfos = periods;
			StartTime = periods[0].TimeOfChange;
			EndTime = periods[periods.Count - 1].FinishTime;
			// The start's date, which GetTachoRecordsForFixedWeek compares against.
			DrivingDateTime = StartTime.Value.Date;
			string registration = vehicle == null ? null : vehicle.VehicleRegistration.VehicleRegistrationNumber;
			// A record with no vehicle, or whose vehicle has an empty registration, shows NO REG.
			Registration = string.IsNullOrEmpty(registration) ? Constants.STR_NO_REG : registration;
			OdoStart = vehicle == null ? 0 : vehicle.VehicleOdometerBegin;
			OdoFinish = vehicle == null ? 0 : vehicle.VehicleOdometerEnd;
			FerryCrossing = ActivityChangeInfo.IsFerryCrossingIn(conditions, StartTime.Value, EndTime.Value);
			// These are defaults until SetVehicleAndJourney runs; IsNewVehicle stays false until
			// then.
			JourneyType = "0";
			IsSelected = true;
		}

		public static PropertyInfo GetJourneyTypeProperty
		{
			// The property is looked up by name, so renaming it makes GetProperty return null.
			get { return typeof(TachoRecord).GetProperty("JourneyType"); }
		}

		public static PropertyInfo GetRegistrationProperty
		{
			get { return typeof(TachoRecord).GetProperty("Registration"); }
		}

		public static PropertyInfo GetcdRegistrationIdProperty
		{
			get { return typeof(TachoRecord).GetProperty("cdRegistrationId"); }
		}

		public long Cnum { get; private set; }

		public DateTime DrivingDateTime { get; private set; }

		public DateTime? StartTime { get; private set; }

		public DateTime? EndTime { get; private set; }

		public bool FerryCrossing { get; private set; }

		public int OdoStart { get; private set; }

		public int OdoFinish { get; private set; }

		public string Registration { get; private set; }

		/// <summary>
		/// Column of the new-vehicle marker beside the registration.
		/// </summary>
		public string cdRegistrationId
		{
			// Returns the same value as Registration under another name.
			get { return Registration; }
		}

		/// <summary>
		/// Journey type key 0 to 4, as text.
		/// </summary>
		public string JourneyType { get; set; }

		public bool IsSelected { get; set; }

		public bool IsNewVehicle { get; private set; }

		public List<ActivityChangeInfo> ActivityChangeInfos { get; private set; }

		public int TotalDriveMinutes
		{
			get { return ActivityChangeInfo.TotalMinutes(ActivityChangeInfos, EntityActivity.ActivityType.DRIVING); }
		}

		public int TotalPoaMinutes
		{
			get { return ActivityChangeInfo.TotalMinutes(ActivityChangeInfos, EntityActivity.ActivityType.AVAILABILITY); }
		}

		public int TotalRestMinutes
		{
			get { return ActivityChangeInfo.TotalMinutes(ActivityChangeInfos, EntityActivity.ActivityType.REST); }
		}

		public int TotalWorkMinutes
		{
			get { return ActivityChangeInfo.TotalMinutes(ActivityChangeInfos, EntityActivity.ActivityType.WORK); }
		}

		internal void SetVehicleAndJourney(string[] unknownVehicles, string defaultJourneyType)
		{
			// An exact, case-sensitive match on the registration; a null list flags nothing.
			IsNewVehicle = unknownVehicles != null && unknownVehicles.Contains(Registration);
			JourneyType = defaultJourneyType ?? "0";
		}
	}

	public class TachoRecords : List<TachoRecord>
	{
		private TachoRecords(IEnumerable<TachoRecord> records)
			: base(records)
		{
		}

		public static TachoRecords NewTachoRecords(DriverShifts shifts)
		{
			// These are the same TachoRecord objects the shifts hold, in shift order.
			return new TachoRecords(shifts.SelectMany(s => s.TachoRecords));
		}

		/// <summary>
		/// The records of all shifts, with the vehicles the service does not know flagged and
		/// the journey type set to the driver's default ("0" when there is none).
		/// </summary>
		public static TachoRecords NewTachoRecords(DriverShifts shifts, string[] unknownVehicles, string defaultJourneyType)
		{
			TachoRecords records = NewTachoRecords(shifts);
			foreach (TachoRecord record in records)
			{
				// The objects are changed in place, so each shift's own TachoRecords also see the
				// flag and the journey type.
				record.SetVehicleAndJourney(unknownVehicles, defaultJourneyType);
			}
			return records;
		}

		/// <summary>
		/// The records of one shift: its activity is cut at each vehicle's first and last use,
		/// and each run in one vehicle (or in none) becomes a record. Time without the card in a
		/// vehicle belongs to no record.
		/// </summary>
		internal static TachoRecords FromShift(List<ActivityChangeInfo> periods, List<CardVehicleRecord> vehicles, List<SpecificConditionRecord> conditions)
		{
			List<TachoRecord> records = new List<TachoRecord>();
			List<ActivityChangeInfo> run = new List<ActivityChangeInfo>();
			CardVehicleRecord runVehicle = null;
			// Periods without the card inserted are skipped but do not close a run, so the same
			// vehicle before and after such a gap stays one record.
			foreach (ActivityChangeInfo period in periods.Where(p => p.CardStatus == EntityActivity.CardStatusInfo.INSERTED))
			{
				// Example: a period from 08:00 to 12:00, with one vehicle's last use and another's
				// first use both at 10:00, gives cuts 08:00, 10:00 and 12:00, so two pieces.
				// Distinct removes the doubled 10:00.
				List<DateTime> cuts = vehicles.SelectMany(v => new[] { v.VehicleFirstUse, v.VehicleLastUse })
				                              .Where(t => t > period.TimeOfChange && t < period.FinishTime)
				                              .Concat(new[] { period.TimeOfChange, period.FinishTime })
				                              .Distinct().OrderBy(t => t).ToList();
				for (int i = 0; i + 1 < cuts.Count; i++)
				{
					// Each piece is matched by its start: the first vehicle in list order whose
					// use interval holds it, with first use inclusive and last use exclusive; the
					// result is null when no vehicle matches.
					CardVehicleRecord vehicle = vehicles.FirstOrDefault(v => v.VehicleFirstUse <= cuts[i] && cuts[i] < v.VehicleLastUse);
					// Vehicles are compared by reference, so a run ends only when the vehicle
					// record changes, including a change to or from no vehicle.
					if (run.Count > 0 && vehicle != runVehicle)
					{
						records.Add(new TachoRecord(run, runVehicle, conditions));
						run = new List<ActivityChangeInfo>();
					}
					runVehicle = vehicle;
					// With no cut inside, the period itself is kept; otherwise Part is called with
					// the piece's two bounds.
					run.Add(cuts.Count == 2 ? period : period.Part(cuts[i], cuts[i + 1]));
				}
			}
			if (run.Count > 0)
			{
				records.Add(new TachoRecord(run, runVehicle, conditions));
			}
			return new TachoRecords(records);
		}

		public TachoRecords GetTachoRecordsBetweenDates(DateTime from, DateTime to)
		{
			// Compares full times, not dates, inclusive at both ends.
			return new TachoRecords(this.Where(t => t.StartTime >= from && t.StartTime <= to));
		}

		public TachoRecords GetTachoRecordsForFixedWeek(DateTime start, DateTime endInclusive)
		{
			// Compares the start date, inclusive at both ends.
			return new TachoRecords(this.Where(t => t.DrivingDateTime >= start.Date && t.DrivingDateTime <= endInclusive.Date));
		}

		public TachoRecords GetSelectedTachoRecords()
		{
			// Keeps the records whose IsSelected is true, which every record is when it is built.
			return new TachoRecords(this.Where(t => t.IsSelected));
		}
	}
}
