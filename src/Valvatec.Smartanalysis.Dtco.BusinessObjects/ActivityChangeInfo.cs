using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;
using EntityActivity = Valvatec.DigitalTachograph.Entities.ActivityChangeInfo;

namespace Valvatec.Smartanalysis.Dtco.BusinessObjects
{
	/// <summary>
	/// One period of a driver's activity: from an activity change on the card until the next
	/// change or the end of the day (UTC).
	/// </summary>
	public class ActivityChangeInfo
	{
		private static long sLastId;

		internal ActivityChangeInfo(EntityActivity change, CardActivityDailyRecord dailyRecord, DateTime timeOfChange, DateTime finishTime, bool isOutOfScope)
		{
			ActivityChangeInfoId = Interlocked.Increment(ref sLastId);
			Activity = change.Activity;
			CardStatus = change.CardStatus;
			DrivingStatus = change.DrivingStatus;
			Slot = change.Slot;
			DailyRecordDailyPresenceCounter = dailyRecord.DailyPresenceCounter;
			TimeOfChange = timeOfChange;
			FinishTime = finishTime;
			IsOutOfScope = isOutOfScope;
			CreatedDate = DateTime.UtcNow;
		}

		/// <summary>
		/// The part of this period between start and finish.
		/// </summary>
		internal ActivityChangeInfo Part(DateTime start, DateTime finish)
		{
			ActivityChangeInfo part = (ActivityChangeInfo)MemberwiseClone();
			part.ActivityChangeInfoId = Interlocked.Increment(ref sLastId);
			part.TimeOfChange = start;
			part.FinishTime = finish;
			return part;
		}

		public long ActivityChangeInfoId { get; private set; }

		public EntityActivity.ActivityType Activity { get; private set; }

		/// <summary>
		/// R, A, W or D for the activity, "?" while the card was not inserted.
		/// </summary>
		public string ActivityCode
		{
			get { return CardStatus == EntityActivity.CardStatusInfo.NOT_INSERTED ? "?" : "RAWD".Substring((int)Activity & 3, 1); }
		}

		public long? CardId { get; private set; }

		public EntityActivity.CardStatusInfo CardStatus { get; private set; }

		public DateTime CreatedDate { get; private set; }

		public int DailyRecordDailyPresenceCounter { get; private set; }

		public EntityActivity.DrivingStatusInfo DrivingStatus { get; private set; }

		public int DurationMinutes
		{
			get { return (int)(FinishTime - TimeOfChange).TotalMinutes; }
		}

		public DateTime FinishTime { get; private set; }

		public bool IsOutOfScope { get; private set; }

		public EntityActivity.SlotInfo Slot { get; private set; }

		public DateTime TimeOfChange { get; private set; }

		/// <summary>
		/// True for rest and for time without the card: the periods that make up a break.
		/// </summary>
		internal bool IsBreak
		{
			get { return CardStatus == EntityActivity.CardStatusInfo.NOT_INSERTED || Activity == EntityActivity.ActivityType.REST; }
		}

		/// <summary>
		/// The periods of one card day record, each lasting until the next change or 24:00.
		/// </summary>
		internal static List<ActivityChangeInfo> FromDailyRecord(CardActivityDailyRecord record, List<SpecificConditionRecord> conditions)
		{
			List<ActivityChangeInfo> periods = new List<ActivityChangeInfo>();
			DateTime day = DateTime.SpecifyKind(record.ActivityRecordDate.Date, DateTimeKind.Utc);
			for (int i = 0; i < record.ActivityChangeInfos.Count; i++)
			{
				DateTime start = day.AddMinutes(Math.Min(record.ActivityChangeInfos[i].Minutes, 1440));
				DateTime finish = i + 1 < record.ActivityChangeInfos.Count ? day.AddMinutes(Math.Min(record.ActivityChangeInfos[i + 1].Minutes, 1440)) : day.AddDays(1);
				if (finish > start)
				{
					periods.Add(new ActivityChangeInfo(record.ActivityChangeInfos[i], record, start, finish, IsOutOfScopeAt(conditions, start)));
				}
			}
			return periods;
		}

		private static bool IsOutOfScopeAt(List<SpecificConditionRecord> conditions, DateTime time)
		{
			SpecificConditionRecord last = conditions.LastOrDefault(c => c.EntryTime <= time &&
				(c.SpecificConditionType == SpecificConditionRecord.OutOfScopeBegin || c.SpecificConditionType == SpecificConditionRecord.OutOfScopeEnd));
			return last != null && last.SpecificConditionType == SpecificConditionRecord.OutOfScopeBegin;
		}

		/// <summary>
		/// Minutes of one activity over the periods during which the card was inserted.
		/// </summary>
		internal static int TotalMinutes(IEnumerable<ActivityChangeInfo> periods, EntityActivity.ActivityType activity)
		{
			return periods == null ? 0 : periods.Where(p => p.CardStatus == EntityActivity.CardStatusInfo.INSERTED && p.Activity == activity).Sum(p => p.DurationMinutes);
		}

		internal static bool IsFerryCrossingIn(List<SpecificConditionRecord> conditions, DateTime start, DateTime end)
		{
			return conditions.Any(c => c.EntryTime >= start && c.EntryTime < end &&
				(c.SpecificConditionType == SpecificConditionRecord.FerryTrainCrossingBegin || c.SpecificConditionType == SpecificConditionRecord.FerryTrainCrossingEnd));
		}

		internal static List<SpecificConditionRecord> GetConditions(DriverCardMasterFile masterFile)
		{
			SpecificConditionsFile file = masterFile == null ? null : masterFile.GetSpecificConditionsFile();
			return file == null ? new List<SpecificConditionRecord>() : file.SpecificConditionRecords;
		}
	}
}
