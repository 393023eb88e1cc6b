/*
 * Reads a driver card built by TachoFileBuilder through DigitalTachoCardFileReader and checks the
 * business objects made from it: daily records, driver shifts and tacho records, with their dates,
 * minute totals, vehicles and week filters. Each test reads a new card through Card(), so a change
 * made to records in one test, such as clearing IsSelected, cannot reach another. Week holds
 * WeekStart, and every expected time is built from it. Index 1 is Tuesday and index 4 is Friday,
 * so Week is a Monday.
 */
using System;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.Smartanalysis.Dtco.BusinessObjects;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using Valvatec.TestData;
using Xunit;

namespace Entities.Tests
{
	public class BusinessObjectsTests
	{
		private static readonly DateTime Week = TachoFileBuilder.WeekStart;

		/// <summary>
		/// Reads the DriverCard(false) bytes, which CardFileTests reads as the generation-one card.
		/// The cast throws InvalidCastException if the reader returns any other file type.
		/// </summary>
		private static DriverCardMasterFile Card()
		{
			return (DriverCardMasterFile)new DigitalTachoCardFileReader(
				new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = TachoFileBuilder.DriverCard(false) }).Read();
		}

		[Fact]
		public void DailyRecordsArePaddedToWholeWeeksWithActivityTotals()
		{
			// Passing true pads the card's days out to whole weeks. Without it, each card day
			// gives one record, which is why the count at the end of this test is 4.
			DailyRecords days = DailyRecords.NewDailyRecords(Card().GetDriverActivityDataFile(), true);

			Assert.Equal(Enumerable.Range(0, 7).Select(d => Week.AddDays(d)), days.Select(d => d.ActivityRecordDate));
			DailyRecord tuesday = days[1];
			// The four totals add up to a full day: 405 + 90 + 45 + 900 = 1440 minutes.
			Assert.Equal(405, tuesday.TotalDriveMinutes);
			Assert.Equal(90, tuesday.TotalWorkMinutes);
			Assert.Equal(45, tuesday.TotalRestMinutes);
			Assert.Equal(900, tuesday.TotalUnknownMinutes);
			Assert.Equal(Week.AddDays(1).AddHours(6), tuesday.ActivityChangeInfos[1].TimeOfChange);
			// Three records come back for Week+2 to Week+4 (days 2, 3 and 4), so both bounds are
			// counted.
			Assert.Equal(3, days.GetDailyRecordsForFixedWeek(Week.AddDays(2), Week.AddDays(4)).Count);
			Assert.Equal(4, DailyRecords.NewDailyRecords(Card()).Count);
		}

		[Fact]
		public void DayWithoutCardRecordIsAnEmptyDayAndPartOfABreak()
		{
			DriverCardMasterFile card = Card();
			// The padded range runs Week to Week+6, so index 4 is Week+4, the day with no card
			// record.
			DailyRecord friday = DailyRecords.NewDailyRecordsBetweenDates(card, Week, Week.AddDays(6), true)[4];

			Assert.Equal(DayOfWeek.Friday, friday.ActivityRecordDate.DayOfWeek);
			Assert.Null(friday.CardDailyRecord);
			Assert.Null(friday.ActivityChangeInfos);
			// The padded day contributes no unknown minutes either, unlike Tuesday's 900.
			Assert.Equal(0, friday.TotalDriveMinutes + friday.TotalUnknownMinutes);
			// Thursday 04:00 to Saturday 07:00, over the empty Friday, ends a shift.
			Assert.Equal(Week.AddDays(5).AddHours(7), DriverShifts.GetDriverShiftsWithChildrenNew(card, Week, Week.AddDays(6)).Last().ShiftStartTime);
		}

		[Fact]
		public void ShiftsHoldOneTachoRecordPerVehicleWithUnknownVehiclesFlagged()
		{
			DriverShifts shifts = DriverShifts.GetDriverShiftsWithChildrenNew(Card(), Week.AddDays(1), Week.AddDays(5));
			// Only registrations in the passed list are flagged IsNewVehicle. The journey type "2"
			// is copied to every record, and a null journey type gives "0".
			TachoRecords records = TachoRecords.NewTachoRecords(shifts, new[] { TachoFileBuilder.Vehicle2 }, "2");

			Assert.Equal(3, shifts.Count);
			// The fourth record has no vehicle registration, so it carries Constants.STR_NO_REG
			// and is not flagged as new.
			Assert.Equal(new[] { TachoFileBuilder.Vehicle1, TachoFileBuilder.Vehicle2, TachoFileBuilder.Vehicle1, Constants.STR_NO_REG },
			             records.Select(r => r.Registration));
			Assert.Equal(new[] { false, true, false, false }, records.Select(r => r.IsNewVehicle));
			Assert.All(records, r => Assert.Equal("2", r.JourneyType));
			Assert.Equal("0", TachoRecords.NewTachoRecords(shifts, null, null)[0].JourneyType);
			Assert.Equal(Week.AddDays(5).AddHours(9), records[3].StartTime);
			// The first record's odometer difference, 350, equals the first shift's TotalDistance.
			Assert.Equal(350, records[0].OdoFinish - records[0].OdoStart);
			Assert.Equal(350, shifts[0].TotalDistance);

			// Records start selected, so clearing one leaves 3 of the 4.
			records[3].IsSelected = false;
			Assert.Equal(3, records.GetSelectedTachoRecords().Count);
			Assert.Equal(2, records.GetTachoRecordsForFixedWeek(Week.AddDays(5), Week.AddDays(6)).Count);
			// Only one shift falls in Week+2 to Week+4: the one that starts on Week+2 and crosses
			// midnight.
			Assert.Single(shifts.GetDriverShiftsForFixedWeek(Week.AddDays(2), Week.AddDays(4)));
		}

		[Fact]
		public void ShiftCrossingMidnightIsOneShiftAndOneRecord()
		{
			DriverShift shift = DriverShifts.GetDriverShiftsWithChildrenNew(Card(), Week, Week.AddDays(6))[1];

			Assert.Equal(Week.AddDays(2).AddHours(20), shift.ShiftStartTime);
			Assert.Equal(Week.AddDays(3).AddHours(4), shift.ShiftEndTime);
			// Driving on both sides of midnight is summed into one shift: 210 + 120 + 90 = 420
			// minutes.
			Assert.Equal(210 + 120 + 90, shift.TotalDriveMinutes);
			Assert.Equal(30, shift.TotalPOAMinutes);
			Assert.True(shift.IsFerryCrossingInShift);
			TachoRecord record = Assert.Single(shift.TachoRecords);
			Assert.Equal(TachoFileBuilder.Vehicle2, record.Registration);
			// DrivingDateTime is the day the shift starts, not the day it ends.
			Assert.Equal(Week.AddDays(2), record.DrivingDateTime);
			Assert.True(record.FerryCrossing);
		}
	}
}
