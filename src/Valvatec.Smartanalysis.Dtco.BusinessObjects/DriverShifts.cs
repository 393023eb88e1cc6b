/*
 * Splits a driver card's activity into duty shifts and gives each shift its tacho records.
 * GetDriverShiftsWithChildrenNew walks the card's days in date order and gathers non-break periods
 * into a current shift. It holds break periods aside until the next non-break period shows how
 * long the gap was: a long enough gap closes the shift, a shorter one folds the held breaks into
 * it. Each DriverShift fixes its start, end, ferry flag and TachoRecords from its period list when
 * it is built, and works out its totals from that list on every read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using EntityActivity = Valvatec.DigitalTachograph.Entities.ActivityChangeInfo;

namespace Valvatec.Smartanalysis.Dtco.BusinessObjects
{
	/// <summary>
	/// A duty period: from the first activity after a qualifying break to the last activity
	/// before the next one (Constants.QUALIFYING_REST_MINUTES), across midnight where it runs on.
	/// </summary>
	public class DriverShift
	{
		/// <summary>
		/// periods must hold at least one entry, because the start and end are read from its first
		/// and last elements; the list is stored by reference, not copied.
		/// </summary>
		internal DriverShift(List<ActivityChangeInfo> periods, List<CardVehicleRecord> vehicles, List<SpecificConditionRecord> conditions)
		{
			ActivityChangeInfos = periods;
			ShiftStartTime = periods[0].TimeOfChange;
			ShiftEndTime = periods[periods.Count - 1].FinishTime;
			IsFerryCrossingInShift = ActivityChangeInfo.IsFerryCrossingIn(conditions, ShiftStartTime.Value, ShiftEndTime.Value);
			TachoRecords = TachoRecords.FromShift(periods, vehicles, conditions);
		}

		internal List<ActivityChangeInfo> ActivityChangeInfos { get; private set; }

		public DateTime? ShiftStartTime { get; private set; }

		public DateTime? ShiftEndTime { get; private set; }

		public bool IsFerryCrossingInShift { get; private set; }

		public int TotalDistance
		{
			// Adds each record's end odometer minus its start odometer; a record with no matching
			// vehicle has 0 to 0 and adds nothing.
			get { return TachoRecords.Sum(t => t.OdoFinish - t.OdoStart); }
		}

		public int TotalDriveMinutes
		{
			get { return ActivityChangeInfo.TotalMinutes(ActivityChangeInfos, EntityActivity.ActivityType.DRIVING); }
		}

		public int TotalPOAMinutes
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

		public TachoRecords TachoRecords { get; private set; }
	}

	public class DriverShifts : List<DriverShift>
	{
		private DriverShifts(IEnumerable<DriverShift> shifts)
			: base(shifts)
		{
		}

		/// <summary>
		/// The shifts on the card that start on a day from 'from' to 'to', each with its tacho
		/// records.
		/// </summary>
		public static DriverShifts GetDriverShiftsWithChildrenNew(DriverCardMasterFile masterFile, DateTime from, DateTime to)
		{
			List<SpecificConditionRecord> conditions = ActivityChangeInfo.GetConditions(masterFile);
			VehiclesUsedFile vehiclesUsed = masterFile.GetVehiclesUsedFile();
			// A card without a vehicles-used file still yields shifts, but with an empty vehicle
			// list every tacho record gets NO REG.
			List<CardVehicleRecord> vehicles = vehiclesUsed == null ? new List<CardVehicleRecord>() : vehiclesUsed.CardVehicleRecords;

			List<DriverShift> shifts = new List<DriverShift>();
			List<ActivityChangeInfo> current = new List<ActivityChangeInfo>();
			// Breaks seen since the last non-break period; whether they join the shift is known
			// only when the next non-break period arrives.
			List<ActivityChangeInfo> pendingBreak = new List<ActivityChangeInfo>();
			foreach (DailyRecord day in DailyRecords.NewDailyRecords(masterFile))
			{
				foreach (ActivityChangeInfo period in day.ActivityChangeInfos)
				{
					if (period.IsBreak)
					{
						pendingBreak.Add(period);
						continue;
					}
					// The break runs from the end of the last activity, so days missing from the
					// card count as break too.
					if (current.Count > 0 && (period.TimeOfChange - current[current.Count - 1].FinishTime).TotalMinutes >= Constants.QUALIFYING_REST_MINUTES)
					{
						// Example: work ends at 18:00 and the next work starts at 04:00 the next
						// day, a gap of 600 minutes, which is at least 540, so the shift closes
						// and the held rest belongs to neither shift.
						shifts.Add(new DriverShift(current, vehicles, conditions));
						// A fresh list is needed because the closed shift keeps the old list;
						// adding to it would grow that shift.
						current = new List<ActivityChangeInfo>();
					}
					else if (current.Count > 0)
					{
						// A shorter gap, such as 8 hours (480 minutes), stays inside the shift
						// together with its break periods.
						current.AddRange(pendingBreak);
					}
					// Breaks before the card's first non-break period are also dropped here,
					// because current is still empty then.
					pendingBreak.Clear();
					current.Add(period);
				}
			}
			if (current.Count > 0)
			{
				shifts.Add(new DriverShift(current, vehicles, conditions));
			}
			// Shifts are built over the whole card and then filtered by start date only. A shift
			// that starts on 'to' keeps its hours past midnight, and one that starts before 'from'
			// is left out even when it runs into the range.
			return new DriverShifts(shifts.Where(s => s.ShiftStartTime.Value.Date >= from.Date && s.ShiftStartTime.Value.Date <= to.Date));
		}

		public DriverShifts GetDriverShiftsForFixedWeek(DateTime start, DateTime endInclusive)
		{
			// The same start-date filter, inclusive at both ends, applied to a list that is
			// already built.
			return new DriverShifts(this.Where(s => s.ShiftStartTime.Value.Date >= start.Date && s.ShiftStartTime.Value.Date <= endInclusive.Date));
		}
	}
}
