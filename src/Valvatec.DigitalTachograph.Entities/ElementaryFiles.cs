using System;
using System.Collections.Generic;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// EF Application_Identification (0501), only the first 5 bytes that every card type has:
	/// typeOfTachographCardId (1 driver, 2 workshop, 3 control, 4 company) and the structure
	/// version.
	/// </summary>
	public class GenericApplicationIdentificationFile : ElementaryFile
	{
		public GenericApplicationIdentificationFile()
			: this(0x050100, 5)
		{
		}

		protected GenericApplicationIdentificationFile(int intFileID, int expectedSize)
			: base(intFileID)
		{
			ExpectedSize = expectedSize;
		}

		public TachoFileType CardType
		{
			get
			{
				switch (Contents == null || Contents.Length == 0 ? 0 : Contents[0])
				{
					case 1:
						return TachoFileType.DriverCard;
					case 2:
						return TachoFileType.WorkshopCard;
					case 3:
						return TachoFileType.ControlCard;
					case 4:
						return TachoFileType.CompanyCard;
					default:
						return TachoFileType.Unknown;
				}
			}
		}
	}

	/// <summary>
	/// EF Application_Identification of a driver card: Gen1 10 bytes, Gen2 17 bytes. Its counts
	/// give the sizes of the variable EFs.
	/// </summary>
	public class DriverCardApplicationIdentificationFile : GenericApplicationIdentificationFile
	{
		public DriverCardApplicationIdentificationFile(byte appendix)
			: base(0x050100 | appendix, appendix == 0 ? 10 : 17)
		{
			HasSignature = true;
		}

		public int NoOfEventsPerType
		{
			get { return Contents[3]; }
		}

		public int NoOfFaultsPerType
		{
			get { return Contents[4]; }
		}

		public int ActivityStructureLength
		{
			get { return TachoData.ReadInt(Contents, 5, 2); }
		}

		public int NoOfCardVehicleRecords
		{
			get { return TachoData.ReadInt(Contents, 7, 2); }
		}

		public int NoOfCardPlaceRecords
		{
			get { return Generation == GenerationEnum.GenerationOne ? Contents[9] : TachoData.ReadInt(Contents, 9, 2); }
		}

		public int NoOfGNSSADRecords
		{
			get { return TachoData.ReadInt(Contents, 11, 2); }
		}

		public int NoOfSpecificConditionRecords
		{
			get { return TachoData.ReadInt(Contents, 13, 2); }
		}

		public int NoOfCardVehicleUnitRecords
		{
			get { return TachoData.ReadInt(Contents, 15, 2); }
		}
	}

	/// <summary>
	/// EF Identification (0520).
	/// </summary>
	public class IdentificationFile : ElementaryFile
	{
		public static string FileIDString = "0520";

		protected IdentificationFile(int intFileID, int expectedSize)
			: base(intFileID)
		{
			ExpectedSize = expectedSize;
			HasSignature = true;
		}
	}

	/// <summary>
	/// EF Identification of a driver card (143 bytes): CardIdentification and
	/// DriverCardHolderIdentification.
	/// </summary>
	public class DriverCardIdentificationFile : IdentificationFile
	{
		public DriverCardIdentificationFile()
			: base(0x052000, 143)
		{
		}

		public DriverCardIdentification DriverCardIdentification
		{
			get { return new DriverCardIdentification(Contents, 0); }
		}

		public DriverCardHolderIdentification DriverCardHolderIdentification
		{
			get { return new DriverCardHolderIdentification(Contents, 65); }
		}
	}

	/// <summary>
	/// EF Identification of the Gen2 application (0520, appendix 02).
	/// </summary>
	public class G2_IdentificationFile : ElementaryFile
	{
		public static string FileIDString = "052002";

		protected G2_IdentificationFile(int expectedSize)
			: base(0x052002)
		{
			ExpectedSize = expectedSize;
			HasSignature = true;
		}
	}

	public class G2_DriverCardIdentificationFile : G2_IdentificationFile
	{
		public G2_DriverCardIdentificationFile()
			: base(143)
		{
		}

		public DriverCardIdentification DriverCardIdentification
		{
			get { return new DriverCardIdentification(Contents, 0); }
		}

		public DriverCardHolderIdentification DriverCardHolderIdentification
		{
			get { return new DriverCardHolderIdentification(Contents, 65); }
		}
	}

	/// <summary>
	/// EF Card_Download (050E): the TimeReal of the last card download, written back by the
	/// download.
	/// </summary>
	public class DriverCardDownloadFile : ElementaryFile
	{
		public DriverCardDownloadFile(DedicatedFile parent)
			: base(0x050E00)
		{
			ExpectedSize = 4;
			HasSignature = true;
		}

		public DateTime LastCardDownload
		{
			get { return TachoData.ReadTimeReal(Contents, 0); }
		}
	}

	/// <summary>
	/// EF Driver_Activity_Data (0504): pointers to the oldest and newest day record, then a
	/// cyclic buffer of CardActivityDailyRecords (previous length, length, date, daily presence
	/// counter, distance, activity changes).
	/// </summary>
	public class DriverActivityDataFile : ElementaryFile
	{
		public static string FileIDString = "0504";

		private byte[] mParsedContents;
		private List<CardActivityDailyRecord> mDailyRecords;

		public DriverActivityDataFile()
			: this(0x050400)
		{
		}

		protected DriverActivityDataFile(int intFileID)
			: base(intFileID)
		{
			HasSignature = true;
		}

		/// <summary>
		/// The day records of the cyclic buffer, oldest first.
		/// </summary>
		public List<CardActivityDailyRecord> CardActivityDailyRecords
		{
			get
			{
				if (!ReferenceEquals(mParsedContents, Contents))
				{
					mDailyRecords = ParseDailyRecords(Contents);
					mParsedContents = Contents;
				}
				return mDailyRecords;
			}
		}

		private static List<CardActivityDailyRecord> ParseDailyRecords(byte[] contents)
		{
			List<CardActivityDailyRecord> records = new List<CardActivityDailyRecord>();
			if (contents == null || contents.Length < 16)
			{
				return records;
			}
			int oldest = TachoData.ReadInt(contents, 0, 2);
			int newest = TachoData.ReadInt(contents, 2, 2);
			int size = contents.Length - 4;
			// The buffer wraps around: copy it twice so a record that crosses the end reads on.
			byte[] ring = new byte[size * 2];
			Buffer.BlockCopy(contents, 4, ring, 0, size);
			Buffer.BlockCopy(contents, 4, ring, size, size);

			int pointer = newest;
			int read = 0;
			while (pointer < size && read < size)
			{
				int previousLength = TachoData.ReadInt(ring, pointer, 2);
				int length = TachoData.ReadInt(ring, pointer + 2, 2);
				if (length < 12 || length > size)
				{
					break;
				}
				CardActivityDailyRecord record = new CardActivityDailyRecord(TachoData.ReadTimeReal(ring, pointer + 4),
					TachoData.ReadBcd(ring, pointer + 8, 2), TachoData.ReadInt(ring, pointer + 10, 2));
				for (int offset = 12; offset + 2 <= length; offset += 2)
				{
					record.ActivityChangeInfos.Add(new ActivityChangeInfo(ring, pointer + offset));
				}
				records.Insert(0, record);
				read += length;
				if (pointer == oldest || previousLength == 0)
				{
					break;
				}
				pointer = (pointer - previousLength + size) % size;
			}
			return records;
		}
	}

	/// <summary>
	/// EF Driver_Activity_Data of the Gen2 application (0504, appendix 02); same layout.
	/// </summary>
	public class G2_DriverActivityDataFile : DriverActivityDataFile
	{
		public G2_DriverActivityDataFile()
			: base(0x050402)
		{
		}
	}

	/// <summary>
	/// EF Vehicles_Used (0505): newest record pointer, then CardVehicleRecords of 31 bytes (Gen1)
	/// or 48 bytes with the VIN (Gen2).
	/// </summary>
	public class VehiclesUsedFile : ElementaryFile
	{
		public VehiclesUsedFile(byte appendix)
			: base(0x050500 | appendix)
		{
			HasSignature = true;
		}

		public List<CardVehicleRecord> CardVehicleRecords
		{
			get
			{
				List<CardVehicleRecord> records = new List<CardVehicleRecord>();
				int recordSize = Generation == GenerationEnum.GenerationOne ? 31 : 48;
				for (int offset = 2; Contents != null && offset + recordSize <= Contents.Length; offset += recordSize)
				{
					if (TachoData.ReadInt(Contents, offset + 6, 4) == 0)
					{
						continue;
					}
					records.Add(new CardVehicleRecord
					{
						VehicleOdometerBegin = TachoData.ReadInt(Contents, offset, 3),
						VehicleOdometerEnd = TachoData.ReadInt(Contents, offset + 3, 3),
						VehicleFirstUse = TachoData.ReadTimeReal(Contents, offset + 6),
						VehicleLastUse = TachoData.ReadTimeReal(Contents, offset + 10),
						VehicleRegistration = new VehicleRegistrationIdentification(Contents[offset + 14],
							TachoData.ReadCodePageString(Contents, offset + 15, 14)),
						VehicleIdentificationNumber = recordSize == 48 ? TachoData.ReadIA5(Contents, offset + 31, 17) : null
					});
				}
				records.Sort((a, b) => a.VehicleFirstUse.CompareTo(b.VehicleFirstUse));
				return records;
			}
		}
	}

	/// <summary>
	/// EF Specific_Conditions (0522): Gen1 56 records of 5 bytes, Gen2 a pointer and then the
	/// records.
	/// </summary>
	public class SpecificConditionsFile : ElementaryFile
	{
		public SpecificConditionsFile(byte appendix)
			: base(0x052200 | appendix)
		{
			HasSignature = true;
		}

		public List<SpecificConditionRecord> SpecificConditionRecords
		{
			get
			{
				List<SpecificConditionRecord> records = new List<SpecificConditionRecord>();
				int start = Generation == GenerationEnum.GenerationOne ? 0 : 2;
				for (int offset = start; Contents != null && offset + 5 <= Contents.Length; offset += 5)
				{
					if (TachoData.ReadInt(Contents, offset, 4) != 0 && Contents[offset + 4] != 0)
					{
						records.Add(new SpecificConditionRecord(TachoData.ReadTimeReal(Contents, offset), Contents[offset + 4]));
					}
				}
				records.Sort((a, b) => a.EntryTime.CompareTo(b.EntryTime));
				return records;
			}
		}
	}
}
