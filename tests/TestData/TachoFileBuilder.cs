using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Valvatec.TestData
{
	/// <summary>
	/// Writes synthetic tachograph files in the layouts of the EU regulation (Annex 1B/1C): a
	/// driver card download (Gen1, or Gen2 with both applications) and a vehicle unit download.
	/// The driver drives two vehicles on four days of the week of Monday 2 November 2026 (UTC):
	/// Tuesday 06:00-15:00 in Vehicle1; Wednesday 20:00 to Thursday 04:00 in Vehicle2 (a shift
	/// across midnight, with a ferry crossing at Thursday 02:00); no record on Friday; Saturday
	/// 07:00-09:00 in Vehicle1 and 09:00-09:30 in no recorded vehicle.
	/// </summary>
	public static class TachoFileBuilder
	{
		public const string Surname = "SAMPLE";
		public const string FirstNames = "ALEX JAMES";
		public const string DriverIdentification = "DB123456789012";
		public const string CardNumber = DriverIdentification + "01";
		public const int IssuingMemberState = 15;
		public const string Vehicle1 = "AB12CDE";
		public const string Vehicle2 = "XY34ZZZ";
		public const string Vin = "WDB9634031L123456";
		public static readonly DateTime WeekStart = new DateTime(2026, 11, 2, 0, 0, 0, DateTimeKind.Utc);
		public static readonly DateTime LastCardDownload = new DateTime(2026, 10, 1, 12, 0, 0, DateTimeKind.Utc);

		// Activity changes per day after WeekStart: minute of the day and R/A/W/D, or X while the
		// card is not inserted.
		private static readonly object[][] Days =
		{
			new object[] { 1, 350, 1, new[] { "X0", "W360", "D390", "R630", "D675", "W840", "X900" } },
			new object[] { 2, 120, 2, new[] { "X0", "W1200", "D1230" } },
			new object[] { 3, 300, 3, new[] { "D0", "A120", "D150", "X240" } },
			new object[] { 5, 50, 4, new[] { "X0", "W420", "D435", "W540", "X570" } }
		};

		// Vehicle uses: registration, odometer begin and end, first and last use (hours after
		// WeekStart).
		private static readonly object[][] Vehicles =
		{
			new object[] { Vehicle1, 100000, 100350, 30.0, 39.0 },
			new object[] { Vehicle2, 200000, 200420, 68.0, 76.0 },
			new object[] { Vehicle1, 100350, 100400, 127.0, 129.0 }
		};

		private static readonly DateTime FerryCrossing = WeekStart.AddHours(74);

		/// <summary>
		/// A driver card download (.ddd): tag (FID + appendix), 2-byte length, value; signatures
		/// under appendix 01 (Gen1, 128 bytes) and 03 (Gen2, 64 bytes). Without activity, the activity
		/// file holds no day record, as on a new card.
		/// </summary>
		public static byte[] DriverCard(bool generation2, bool withActivity = true)
		{
			MemoryStream file = new MemoryStream();
			Tlv(file, 0x000200, Filled(25, 0x11));
			Tlv(file, 0x000500, Filled(8, 0x22));
			WriteApplication(file, 0x00, generation2, withActivity);
			if (generation2)
			{
				WriteApplication(file, 0x02, generation2, withActivity);
			}
			return file.ToArray();
		}

		private static void WriteApplication(MemoryStream file, byte appendix, bool generation2, bool withActivity)
		{
			bool g2 = appendix == 0x02;
			int signature = g2 ? 64 : 128;
			int activityLength = 5544, vehicleRecords = 84, placeRecords = 84, eventsPerType = g2 ? 12 : 6, faultsPerType = g2 ? 24 : 12;
			int vehicleSize = g2 ? 48 : 31;

			MemoryStream application = new MemoryStream();
			application.WriteByte(1);
			Write(application, generation2 ? 0x0100 : 0x0002, 2);
			application.WriteByte((byte)eventsPerType);
			application.WriteByte((byte)faultsPerType);
			Write(application, activityLength, 2);
			Write(application, vehicleRecords, 2);
			Write(application, placeRecords, g2 ? 2 : 1);
			if (g2)
			{
				Write(application, 24, 2);
				Write(application, 56, 2);
				Write(application, 84, 2);
			}

			if (g2)
			{
				Tlv(file, 0xC10002, Certificate(0x01));
				Tlv(file, 0xC10102, Certificate(0x02));
				Tlv(file, 0xC10802, Certificate(0x03));
			}
			else
			{
				Tlv(file, 0xC10000, Filled(194, 0x33));
				Tlv(file, 0xC10800, Filled(194, 0x44));
			}
			Signed(file, 0x050100 | appendix, application.ToArray(), signature);
			Signed(file, 0x052000 | appendix, Identification(), signature);
			Signed(file, 0x050E00 | appendix, TimeReal(LastCardDownload), signature);
			Signed(file, 0x052100 | appendix, Filled(53, 0x20), signature);
			Signed(file, 0x050200 | appendix, new byte[(g2 ? 11 : 6) * eventsPerType * 24], signature);
			Signed(file, 0x050300 | appendix, new byte[2 * faultsPerType * 24], signature);
			Signed(file, 0x050400 | appendix, withActivity ? Activity(activityLength) : new byte[4 + activityLength], signature);
			Signed(file, 0x050500 | appendix, VehiclesUsed(vehicleRecords, vehicleSize), signature);
			Signed(file, 0x050600 | appendix, new byte[(g2 ? 2 + placeRecords * 21 : 1 + placeRecords * 10)], signature);
			Signed(file, 0x050700 | appendix, new byte[19], signature);
			Signed(file, 0x050800 | appendix, new byte[46], signature);
			byte[] conditions = new byte[g2 ? 2 + 56 * 5 : 56 * 5];
			Array.Copy(TimeReal(FerryCrossing), 0, conditions, g2 ? 2 : 0, 4);
			conditions[g2 ? 6 : 4] = 3;
			Signed(file, 0x052200 | appendix, conditions, signature);
			if (g2)
			{
				Signed(file, 0x052302, new byte[2 + 84 * 10], signature);
				Signed(file, 0x052402, new byte[2 + 24 * 18], signature);
			}
		}

		/// <summary>
		/// A TLV-coded Gen2 certificate: tag 7F21, length 81 C8, 200 bytes.
		/// </summary>
		private static byte[] Certificate(byte fill)
		{
			byte[] certificate = Filled(204, fill);
			certificate[0] = 0x7F;
			certificate[1] = 0x21;
			certificate[2] = 0x81;
			certificate[3] = 0xC8;
			return certificate;
		}

		private static byte[] Identification()
		{
			MemoryStream id = new MemoryStream();
			id.WriteByte(IssuingMemberState);
			Text(id, CardNumber, 16);
			Name(id, "DVLA");
			id.Write(TimeReal(new DateTime(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc)), 0, 4);
			id.Write(TimeReal(new DateTime(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc)), 0, 4);
			id.Write(TimeReal(new DateTime(2029, 1, 1, 0, 0, 0, DateTimeKind.Utc)), 0, 4);
			Name(id, Surname);
			Name(id, FirstNames);
			id.Write(new byte[] { 0x19, 0x80, 0x05, 0x17 }, 0, 4);
			Text(id, "en", 2);
			return id.ToArray();
		}

		/// <summary>
		/// EF Driver_Activity_Data: oldest and newest record pointers, then the day records one
		/// after the other in a buffer of the given length.
		/// </summary>
		private static byte[] Activity(int bufferLength)
		{
			MemoryStream buffer = new MemoryStream();
			int previousLength = 0, newest = 0;
			foreach (object[] day in Days)
			{
				string[] changes = (string[])day[3];
				int length = 12 + changes.Length * 2;
				newest = (int)buffer.Length;
				Write(buffer, previousLength, 2);
				Write(buffer, length, 2);
				buffer.Write(TimeReal(WeekStart.AddDays((int)day[0])), 0, 4);
				Write(buffer, ((int)day[2] / 10) * 16 + (int)day[2] % 10, 2);
				Write(buffer, (int)day[1], 2);
				foreach (string change in changes)
				{
					int code = "RAWD".IndexOf(change[0]);
					int value = (change[0] == 'X' ? 0x2000 : code << 11) | int.Parse(change.Substring(1));
					Write(buffer, value, 2);
				}
				previousLength = length;
			}
			byte[] activity = new byte[4 + bufferLength];
			activity[2] = (byte)(newest >> 8);
			activity[3] = (byte)newest;
			Array.Copy(buffer.ToArray(), 0, activity, 4, buffer.Length);
			return activity;
		}

		private static byte[] VehiclesUsed(int records, int recordSize)
		{
			MemoryStream used = new MemoryStream();
			Write(used, Vehicles.Length - 1, 2);
			foreach (object[] vehicle in Vehicles)
			{
				Write(used, (int)vehicle[1], 3);
				Write(used, (int)vehicle[2], 3);
				used.Write(TimeReal(WeekStart.AddHours((double)vehicle[3])), 0, 4);
				used.Write(TimeReal(WeekStart.AddHours((double)vehicle[4])), 0, 4);
				Registration(used, (string)vehicle[0]);
				Write(used, 0x0001, 2);
				if (recordSize == 48)
				{
					Text(used, Vin, 17);
				}
			}
			used.SetLength(2 + records * recordSize);
			return used.ToArray();
		}

		/// <summary>
		/// A vehicle unit download of Vehicle1: the Overview TREP (76 01, or 76 21 with record
		/// arrays for Gen2) and, for Gen1, one Activities TREP (76 02) per driving day.
		/// </summary>
		public static byte[] VuDownload(bool generation2)
		{
			MemoryStream file = new MemoryStream();
			file.WriteByte(0x76);
			if (generation2)
			{
				file.WriteByte(0x21);
				RecordArray(file, 0x04, Filled(205, 0x55));
				RecordArray(file, 0x0F, Filled(205, 0x66));
				RecordArray(file, 0x0A, Encoding.ASCII.GetBytes(Vin));
				MemoryStream registration = new MemoryStream();
				Registration(registration, Vehicle1);
				RecordArray(file, 0x24, registration.ToArray());
				RecordArray(file, 0x03, TimeReal(WeekStart.AddDays(7)));
				RecordArray(file, 0x08, Filled(64, 0x5A));
				return file.ToArray();
			}
			file.WriteByte(0x01);
			file.Write(Filled(194, 0x55), 0, 194);
			file.Write(Filled(194, 0x66), 0, 194);
			Text(file, Vin, 17);
			Registration(file, Vehicle1);
			file.Write(TimeReal(WeekStart.AddDays(7)), 0, 4);
			file.Write(TimeReal(WeekStart.AddDays(1)), 0, 4);
			file.Write(TimeReal(WeekStart.AddDays(6)), 0, 4);
			file.WriteByte(0x01);
			file.Write(new byte[4 + 18 + 36], 0, 58);
			file.WriteByte(0);
			file.WriteByte(0);
			file.Write(Filled(128, 0x5A), 0, 128);
			foreach (object[] day in new[] { Days[0], Days[3] })
			{
				file.WriteByte(0x76);
				file.WriteByte(0x02);
				DateTime date = WeekStart.AddDays((int)day[0]);
				file.Write(TimeReal(date), 0, 4);
				Write(file, 100000, 3);
				// One card insertion: holder, card number, expiry, insertion, odometer, slot,
				// withdrawal, odometer, previous vehicle (Vehicle2) and manual input flag.
				Write(file, 1, 2);
				Name(file, Surname);
				Name(file, FirstNames);
				file.WriteByte(0x01);
				file.WriteByte(IssuingMemberState);
				Text(file, CardNumber, 16);
				file.Write(TimeReal(new DateTime(2029, 1, 1, 0, 0, 0, DateTimeKind.Utc)), 0, 4);
				file.Write(TimeReal(date.AddHours(6)), 0, 4);
				Write(file, 100000, 3);
				file.WriteByte(0);
				file.Write(TimeReal(date.AddHours(15)), 0, 4);
				Write(file, 100350, 3);
				Registration(file, Vehicle2);
				file.Write(TimeReal(WeekStart.AddHours(76)), 0, 4);
				file.WriteByte(0);
				string[] changes = (string[])day[3];
				Write(file, changes.Length, 2);
				foreach (string change in changes)
				{
					Write(file, (change[0] == 'X' ? 0x2000 : "RAWD".IndexOf(change[0]) << 11) | int.Parse(change.Substring(1)), 2);
				}
				file.WriteByte(0);
				Write(file, 0, 2);
				file.Write(Filled(128, 0x5A), 0, 128);
			}
			return file.ToArray();
		}

		private static void RecordArray(Stream stream, byte recordType, byte[] record)
		{
			stream.WriteByte(recordType);
			Write(stream, record.Length, 2);
			Write(stream, 1, 2);
			stream.Write(record, 0, record.Length);
		}

		private static void Signed(Stream stream, int tag, byte[] value, int signatureLength)
		{
			Tlv(stream, tag, value);
			Tlv(stream, tag + 1, Filled(signatureLength, 0x5A));
		}

		private static void Tlv(Stream stream, int tag, byte[] value)
		{
			Write(stream, tag, 3);
			Write(stream, value.Length, 2);
			stream.Write(value, 0, value.Length);
		}

		private static void Write(Stream stream, int value, int length)
		{
			for (int i = length - 1; i >= 0; i--)
			{
				stream.WriteByte((byte)(value >> (8 * i)));
			}
		}

		private static byte[] TimeReal(DateTime time)
		{
			MemoryStream stream = new MemoryStream();
			Write(stream, (int)(time - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds, 4);
			return stream.ToArray();
		}

		private static void Text(Stream stream, string text, int length)
		{
			byte[] bytes = Encoding.ASCII.GetBytes(text.PadRight(length));
			stream.Write(bytes, 0, length);
		}

		/// <summary>
		/// Name: code page 1 (ISO 8859-1) and 35 characters.
		/// </summary>
		private static void Name(Stream stream, string name)
		{
			stream.WriteByte(1);
			Text(stream, name, 35);
		}

		private static void Registration(Stream stream, string registration)
		{
			stream.WriteByte(IssuingMemberState);
			stream.WriteByte(1);
			Text(stream, registration, 13);
		}

		private static byte[] Filled(int length, byte value)
		{
			byte[] bytes = new byte[length];
			for (int i = 0; i < length; i++)
			{
				bytes[i] = value;
			}
			return bytes;
		}
	}
}
