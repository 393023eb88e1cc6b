using System;
using System.Text;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// Decoding of the data types of the tachograph regulation (Annex 1B/1C, Appendix 1): all
	/// integers big-endian, TimeReal in seconds since 1970-01-01 00:00 UTC.
	/// </summary>
	internal static class TachoData
	{
		internal static int ReadInt(byte[] data, int offset, int length)
		{
			int value = 0;
			for (int i = 0; i < length; i++)
			{
				value = (value << 8) | data[offset + i];
			}
			return value;
		}

		internal static DateTime ReadTimeReal(byte[] data, int offset)
		{
			return new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds((uint)ReadInt(data, offset, 4));
		}

		internal static int ReadBcd(byte[] data, int offset, int length)
		{
			int value = 0;
			for (int i = 0; i < length; i++)
			{
				value = value * 100 + (data[offset + i] >> 4) * 10 + (data[offset + i] & 0x0F);
			}
			return value;
		}

		internal static string ReadIA5(byte[] data, int offset, int length)
		{
			return Encoding.ASCII.GetString(data, offset, length).TrimEnd(' ', '\0');
		}

		/// <summary>
		/// A string with a leading code page byte: 1..16 are ISO/IEC 8859-1..16, anything else is
		/// read as 8859-1.
		/// </summary>
		internal static string ReadCodePageString(byte[] data, int offset, int length)
		{
			Encoding encoding;
			try
			{
				encoding = data[offset] >= 1 && data[offset] <= 16 ? Encoding.GetEncoding(28590 + data[offset]) : Encoding.GetEncoding(28591);
			}
			catch (ArgumentException)
			{
				encoding = Encoding.GetEncoding(28591);
			}
			catch (NotSupportedException)
			{
				encoding = Encoding.GetEncoding(28591);
			}
			return encoding.GetString(data, offset + 1, length - 1).TrimEnd(' ', '\0');
		}
	}

	/// <summary>
	/// Name: a code page byte and 35 characters.
	/// </summary>
	public class Name
	{
		private readonly string mText;

		internal Name(byte[] data, int offset)
		{
			mText = TachoData.ReadCodePageString(data, offset, 36);
		}

		public override string ToString()
		{
			return mText;
		}
	}

	public class HolderName
	{
		internal HolderName(byte[] data, int offset)
		{
			HolderSurname = new Name(data, offset);
			HolderFirstnames = new Name(data, offset + 36);
		}

		public Name HolderSurname { get; private set; }

		public Name HolderFirstnames { get; private set; }

		public string HolderFullName
		{
			get { return (HolderFirstnames + " " + HolderSurname).Trim(); }
		}
	}

	public class NationNumeric
	{
		internal NationNumeric(int value)
		{
			IntValue = value;
		}

		public int IntValue { get; private set; }

		public override string ToString()
		{
			return IntValue.ToString();
		}
	}

	/// <summary>
	/// An IA5 (ASCII) string of the card data.
	/// </summary>
	public class IA5String
	{
		internal IA5String(string value)
		{
			Value = value;
		}

		public string Value { get; private set; }

		public override string ToString()
		{
			return Value;
		}
	}

	/// <summary>
	/// CardNumber of a driver card: driverIdentification (14), replacement index and renewal
	/// index. ToString gives the whole 16 characters.
	/// </summary>
	public class DriverCardNumber
	{
		private readonly string mCardNumber;

		internal DriverCardNumber(byte[] data, int offset)
		{
			mCardNumber = TachoData.ReadIA5(data, offset, 16);
			DriverIdentification = TachoData.ReadIA5(data, offset, 14);
			CardHolderIdentification = new IA5String(DriverIdentification);
		}

		public string DriverIdentification { get; private set; }

		public IA5String CardHolderIdentification { get; private set; }

		public override string ToString()
		{
			return mCardNumber;
		}
	}

	/// <summary>
	/// CardIdentification (65 bytes): issuing member state, card number, issuing authority and
	/// dates.
	/// </summary>
	public class DriverCardIdentification
	{
		internal DriverCardIdentification(byte[] data, int offset)
		{
			CardIssuingMemberState = new NationNumeric(data[offset]);
			CardNumber = new DriverCardNumber(data, offset + 1);
		}

		public NationNumeric CardIssuingMemberState { get; private set; }

		public DriverCardNumber CardNumber { get; private set; }
	}

	/// <summary>
	/// DriverCardHolderIdentification (78 bytes): holder name, birth date, preferred language.
	/// </summary>
	public class DriverCardHolderIdentification
	{
		internal DriverCardHolderIdentification(byte[] data, int offset)
		{
			CardHolderName = new HolderName(data, offset);
		}

		public HolderName CardHolderName { get; private set; }
	}

	/// <summary>
	/// VehicleRegistrationIdentification: nation and registration number (code page + 13).
	/// </summary>
	public class VehicleRegistrationIdentification
	{
		internal VehicleRegistrationIdentification(int nation, string number)
		{
			VehicleRegistrationNation = new NationNumeric(nation);
			VehicleRegistrationNumber = number;
		}

		public NationNumeric VehicleRegistrationNation { get; private set; }

		public string VehicleRegistrationNumber { get; private set; }

		public override string ToString()
		{
			return VehicleRegistrationNumber;
		}
	}

	/// <summary>
	/// One activity change of a card daily record (2 bytes 'scpaattttttttttt'): slot, driving
	/// status, card status, activity and the minute of the day (UTC) it starts.
	/// </summary>
	public class ActivityChangeInfo
	{
		public enum ActivityType
		{
			REST = 0,
			AVAILABILITY = 1,
			WORK = 2,
			DRIVING = 3,
			Drive = DRIVING,
			RestAssumed = 4,
			NOT_DEFINED = 5,
			RESERVED = 6,
			ERROR_INDICATION = 7
		}

		public enum SlotInfo
		{
			DRIVER = 0,
			CO_DRIVER = 1
		}

		public enum DrivingStatusInfo
		{
			SINGLE = 0,
			CREW = 1,
			Unknown = 2
		}

		public enum CardStatusInfo
		{
			INSERTED = 0,
			NOT_INSERTED = 1
		}

		internal ActivityChangeInfo(byte[] data, int offset)
		{
			int value = TachoData.ReadInt(data, offset, 2);
			Slot = (SlotInfo)(value >> 15);
			CardStatus = (CardStatusInfo)((value >> 13) & 1);
			// With the card not inserted, the 'p' bit tells a known (manually entered) status from
			// an unknown one.
			bool crewOrKnown = ((value >> 14) & 1) == 1;
			DrivingStatus = CardStatus == CardStatusInfo.INSERTED
				? (crewOrKnown ? DrivingStatusInfo.CREW : DrivingStatusInfo.SINGLE)
				: DrivingStatusInfo.Unknown;
			Activity = (ActivityType)((value >> 11) & 3);
			Minutes = value & 0x7FF;
		}

		public SlotInfo Slot { get; private set; }

		public DrivingStatusInfo DrivingStatus { get; private set; }

		public CardStatusInfo CardStatus { get; private set; }

		public ActivityType Activity { get; private set; }

		/// <summary>
		/// Minutes after 00:00 UTC of the record's day.
		/// </summary>
		public int Minutes { get; private set; }
	}

	/// <summary>
	/// CardActivityDailyRecord: the activities of one day on the card.
	/// </summary>
	public class CardActivityDailyRecord
	{
		internal CardActivityDailyRecord(DateTime activityRecordDate, int dailyPresenceCounter, int dayDistance)
		{
			ActivityRecordDate = activityRecordDate;
			DailyPresenceCounter = dailyPresenceCounter;
			DayDistance = dayDistance;
			ActivityChangeInfos = new System.Collections.Generic.List<ActivityChangeInfo>();
		}

		public DateTime ActivityRecordDate { get; private set; }

		public int DailyPresenceCounter { get; private set; }

		public int DayDistance { get; private set; }

		public System.Collections.Generic.List<ActivityChangeInfo> ActivityChangeInfos { get; private set; }
	}

	/// <summary>
	/// CardVehicleRecord: one vehicle the card was used in, with odometer and first/last use.
	/// </summary>
	public class CardVehicleRecord
	{
		public int VehicleOdometerBegin { get; internal set; }

		public int VehicleOdometerEnd { get; internal set; }

		public DateTime VehicleFirstUse { get; internal set; }

		public DateTime VehicleLastUse { get; internal set; }

		public VehicleRegistrationIdentification VehicleRegistration { get; internal set; }

		/// <summary>
		/// Only in Gen2 records; null in Gen1.
		/// </summary>
		public string VehicleIdentificationNumber { get; internal set; }
	}

	/// <summary>
	/// SpecificConditionRecord: 1 out of scope begin, 2 out of scope end, 3 ferry/train crossing
	/// (begin), 4 ferry/train crossing end (Gen2).
	/// </summary>
	public class SpecificConditionRecord
	{
		public const int OutOfScopeBegin = 1;
		public const int OutOfScopeEnd = 2;
		public const int FerryTrainCrossingBegin = 3;
		public const int FerryTrainCrossingEnd = 4;

		internal SpecificConditionRecord(DateTime entryTime, int specificConditionType)
		{
			EntryTime = entryTime;
			SpecificConditionType = specificConditionType;
		}

		public DateTime EntryTime { get; private set; }

		public int SpecificConditionType { get; private set; }
	}
}
