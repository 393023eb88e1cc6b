/*
 * Turns a driver activity file into one DailyRecord for each card day record, with activity
 * periods from ActivityChangeInfo.FromDailyRecord. Every public factory ends in Build. Build keeps
 * the records whose date falls in a range, can pad the list with empty days to whole
 * Monday-to-Sunday weeks, and sorts the result by date. Each day works out its totals from its
 * period list every time they are read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using EntityActivity = Valvatec.DigitalTachograph.Entities.ActivityChangeInfo;

namespace Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly
{
	/// <summary>
	/// One day of a driver card: its activity periods and the minutes of each activity. A day
	/// without a card record has no periods and no CardDailyRecord.
	/// </summary>
	public class DailyRecord
	{
		/// <summary>
		/// Filler days pass null for both cardDailyRecord and activityChangeInfos.
		/// </summary>
		internal DailyRecord(DateTime activityRecordDate, CardActivityDailyRecord cardDailyRecord, List<ActivityChangeInfo> activityChangeInfos)
		{
			ActivityRecordDate = activityRecordDate;
			CardDailyRecord = cardDailyRecord;
			ActivityChangeInfos = activityChangeInfos;
		}

		public DateTime ActivityRecordDate { get; private set; }

		public CardActivityDailyRecord CardDailyRecord { get; private set; }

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

		/// <summary>
		/// Minutes the card was not inserted.
		/// </summary>
		public int TotalUnknownMinutes
		{
			// The null check is there for filler days, whose period list is null.
			get { return ActivityChangeInfos == null ? 0 : ActivityChangeInfos.Where(p => p.CardStatus == EntityActivity.CardStatusInfo.NOT_INSERTED).Sum(p => p.DurationMinutes); }
		}
	}

	/// <summary>
	/// The days of a driver card, oldest first; with completeFixedWeeks the list is filled out to
	/// whole weeks, Monday to Sunday, with empty days.
	/// </summary>
	public class DailyRecords : List<DailyRecord>
	{
		private DailyRecords(IEnumerable<DailyRecord> records)
			: base(records)
		{
		}

		public static DailyRecords NewDailyRecords(DriverActivityDataFile file, bool completeFixedWeeks)
		{
			// No specific conditions are passed here, unlike the master-file overloads, which read
			// them from the card.
			return Build(file, new List<SpecificConditionRecord>(), DateTime.MinValue, DateTime.MaxValue, completeFixedWeeks);
		}

		public static DailyRecords NewDailyRecords(DriverCardMasterFile masterFile)
		{
			// MinValue to MaxValue keeps every day of the file.
			return NewDailyRecordsBetweenDates(masterFile, DateTime.MinValue, DateTime.MaxValue, false);
		}

		public static DailyRecords NewDailyRecordsBetweenDates(DriverCardMasterFile masterFile, DateTime from, DateTime to, bool completeFixedWeeks)
		{
			return Build(masterFile.GetDriverActivityDataFile(), ActivityChangeInfo.GetConditions(masterFile), from, to, completeFixedWeeks);
		}

		private static DailyRecords Build(DriverActivityDataFile file, List<SpecificConditionRecord> conditions, DateTime from, DateTime to, bool completeFixedWeeks)
		{
			List<DailyRecord> days = new List<DailyRecord>();
			// A null file gives an empty list, and no padding is added because days.Count is 0.
			if (file != null)
			{
				foreach (CardActivityDailyRecord record in file.CardActivityDailyRecords)
				{
					// Both bounds are inclusive and compared by date only; two records with the
					// same date are both kept.
					if (record.ActivityRecordDate.Date >= from.Date && record.ActivityRecordDate.Date <= to.Date)
					{
						days.Add(new DailyRecord(record.ActivityRecordDate.Date, record, ActivityChangeInfo.FromDailyRecord(record, conditions)));
					}
				}
			}
			if (completeFixedWeeks && days.Count > 0)
			{
				DateTime first = GetWeekStart(days[0].ActivityRecordDate);
				// The Monday of the last day's week plus 6 days gives that week's Sunday.
				DateTime last = GetWeekStart(days[days.Count - 1].ActivityRecordDate).AddDays(6);
				for (DateTime day = first; day <= last; day = day.AddDays(1))
				{
					// Dates are compared exactly. This matches because Build stores
					// ActivityRecordDate as .Date, and day runs over midnights starting from
					// GetWeekStart.
					if (!days.Any(d => d.ActivityRecordDate == day))
					{
						days.Add(new DailyRecord(day, null, null));
					}
				}
			}
			// Padding days were appended after the card days, so this sort puts them in their
			// places.
			return new DailyRecords(days.OrderBy(d => d.ActivityRecordDate));
		}

		internal static DateTime GetWeekStart(DateTime date)
		{
			// Example: Sunday has DayOfWeek 0, and (0 + 6) % 7 = 6, so the date goes back 6 days
			// to Monday; a Monday gives 0 and stays. The time of day is dropped.
			return date.Date.AddDays(-(((int)date.DayOfWeek + 6) % 7));
		}

		public DailyRecords GetDailyRecordsForFixedWeek(DateTime start, DateTime endInclusive)
		{
			// Both ends are inclusive and compared by date.
			return new DailyRecords(this.Where(d => d.ActivityRecordDate >= start.Date && d.ActivityRecordDate <= endInclusive.Date));
		}
	}
}
