/*
 * Builds the file tree of a tachograph card from a SourceDevice. ReadMasterFile checks the
 * source's file type and reads the 5-byte application identification to learn the card type. For a
 * driver card it also reads the Gen1 driver identification and, on a Gen2 card, the Gen2 one,
 * whose counts size the variable EFs that DriverTachographFile adds. A company card gets a fixed
 * list whose activity EF is sized from its own identification, and other types keep only the
 * identification already read. Every EF not yet filled is then read, and those the source cannot
 * supply are removed. DriverCardMasterFile then finds holder and activity EFs by ID string,
 * preferring the Gen1 file over the Gen2 one.
 */
using System;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// The MF of a tachograph card. ReadMasterFile reads a card, or a downloaded card file, from
	/// a source device EF by EF and returns the master of the card's type.
	/// </summary>
	public class SmartcardMasterFile : MasterFile
	{
		/// <summary>
		/// Stays Card except on masters created in ReadMasterFile for card types that have no
		/// subclass of their own.
		/// </summary>
		private TachoFileType mTachoFileType = TachoFileType.Card;

		public override TachoFileType TachoFileType
		{
			get { return mTachoFileType; }
		}

		public DigitalFile ReadMasterFile(SourceDevice source)
		{
			// An unknown source is rejected before any EF is read.
			if (source.GetFileType() == TachoFileType.Unknown)
			{
				throw new UnknownDigitalFileTypeException();
			}
			GenerationEnum generation = source.CardGeneration();
			// The default constructor uses ID 0x050100 with 5 expected bytes, and its first byte
			// gives the card type.
			GenericApplicationIdentificationFile cardType = new GenericApplicationIdentificationFile();
			if (!source.ReadFile(cardType))
			{
				throw new UnknownDigitalFileTypeException();
			}

			SmartcardMasterFile master;
			TachographApplicationFile application;
			switch (cardType.CardType)
			{
				case TachoFileType.DriverCard:
					DriverCardApplicationIdentificationFile g1 = ReadApplicationIdentification(source, 0x00);
					// The Gen2 identification is read only when the source reports Generation Two.
					// ReadRequired throws if either identification is shorter than its expected
					// size, 10 bytes for Gen1 and 17 for Gen2.
					DriverCardApplicationIdentificationFile g2 = generation == GenerationEnum.GenerationTwo ? ReadApplicationIdentification(source, 0x02) : null;
					master = new DriverCardMasterFile();
					application = new DriverTachographFile(g1, g2);
					break;
				case TachoFileType.CompanyCard:
					master = new CompanyCardMasterFile();
					application = new TachographApplicationFile();
					// A second identification object, expected at 5 bytes, is read with a
					// signature. Its bytes 3 and 4 give the record count used to size the company
					// activity EF below.
					GenericApplicationIdentificationFile companyApplication = new GenericApplicationIdentificationFile { HasSignature = true };
					ReadRequired(source, companyApplication);
					application.AddFile(0xC10000, 194, false);
					application.AddFile(0xC10800, 194, false);
					application.Files.Add(companyApplication);
					application.AddFile(0x052000, 139, true);
					// EF Company_Activity_Data: a pointer and noOfCompanyActivityRecords x 46.
					application.AddFile(0x050D00, 2 + TachoData.ReadInt(companyApplication.Contents, 3, 2) * 46, true);
					break;
				default:
					// The object initialiser can set the private field because the new object is
					// of the same class; it gives an unmapped card type, such as a workshop card,
					// its own TachoFileType.
					master = new SmartcardMasterFile { mTachoFileType = cardType.CardType };
					application = new TachographApplicationFile();
					// The identification already read is added with its Contents set, so the loop
					// below does not read it again.
					application.Files.Add(cardType);
					break;
			}

			// EF ICC and EF IC sit under the MF; a card may refuse them from the application DF.
			master.Files.Add(new ElementaryFile(0x000200) { ExpectedSize = 25 });
			// Both MF-level EFs are added before the application, so they are read first.
			master.Files.Add(new ElementaryFile(0x000500) { ExpectedSize = 8 });
			master.Files.Add(application);
			// The loop iterates over a copy, which lets it remove files from the tree while it
			// runs.
			foreach (ElementaryFile file in new System.Collections.Generic.List<ElementaryFile>(master.AllElementaryFiles()))
			{
				// Files that already hold Contents, such as the identifications read above, are
				// skipped. A failed read or a null result removes the file from its parent: an ID
				// shifted right 8 bits that is at most 0x0005 belongs to the MF (0x000200 gives
				// 0x0002), otherwise to the application (0x050400 gives 0x0504).
				if (file.Contents == null && (!source.ReadFile(file) || file.Contents == null))
				{
					(file.IntFileID >> 8 <= 0x0005 ? master : (DedicatedFile)application).Files.Remove(file);
				}
			}
			// A driver card that yields neither a Gen1 nor a Gen2 identification EF is rejected.
			if (master is DriverCardMasterFile && ((DriverCardMasterFile)master).GetIdentification() == null)
			{
				throw new UnknownDigitalFileTypeException();
			}
			return master;
		}

		private static DriverCardApplicationIdentificationFile ReadApplicationIdentification(SourceDevice source, byte appendix)
		{
			DriverCardApplicationIdentificationFile file = new DriverCardApplicationIdentificationFile(appendix);
			ReadRequired(source, file);
			return file;
		}

		private static void ReadRequired(SourceDevice source, ElementaryFile file)
		{
			// Data that is present but short also fails. For example, Gen2 contents of 10 bytes
			// fail the expected 17.
			if (!source.ReadFile(file) || file.Contents == null || file.Contents.Length < file.ExpectedSize)
			{
				throw new UnknownDigitalFileTypeException();
			}
		}
	}

	/// <summary>
	/// The MF of a driver card, with the holder and the activity of the Gen1 application, or of
	/// the Gen2 application when the Gen1 one is missing.
	/// </summary>
	public class DriverCardMasterFile : SmartcardMasterFile
	{
		public override TachoFileType TachoFileType
		{
			get { return TachoFileType.DriverCard; }
		}

		/// <summary>
		/// The ID strings are looked up in the application DF. The Gen1 file is returned when
		/// present, otherwise the Gen2 one, and null when there is no application DF.
		/// </summary>
		private DigitalFile FindFile(string g1FileID, string g2FileID)
		{
			DedicatedFile application = this[TachographApplicationFile.FileIDString] as DedicatedFile;
			return application == null ? null : application[g1FileID] ?? application[g2FileID];
		}

		internal ElementaryFile GetIdentification()
		{
			return (ElementaryFile)FindFile(IdentificationFile.FileIDString, G2_IdentificationFile.FileIDString);
		}

		public DriverCardIdentification DriverCardIdentification
		{
			get
			{
				// The getter used depends on whether the Gen1 or the Gen2 identification class was
				// found.
				ElementaryFile file = GetIdentification();
				return file is DriverCardIdentificationFile
					? ((DriverCardIdentificationFile)file).DriverCardIdentification
					: ((G2_DriverCardIdentificationFile)file).DriverCardIdentification;
			}
		}

		private HolderName CardHolderName
		{
			get
			{
				ElementaryFile file = GetIdentification();
				return file is DriverCardIdentificationFile
					? ((DriverCardIdentificationFile)file).DriverCardHolderIdentification.CardHolderName
					: ((G2_DriverCardIdentificationFile)file).DriverCardHolderIdentification.CardHolderName;
			}
		}

		public string DriverCardNumber
		{
			get { return DriverCardIdentification.CardNumber.ToString(); }
		}

		public string DriverCardHolderFirstnames
		{
			get { return CardHolderName.HolderFirstnames.ToString(); }
		}

		public string DriverCardHolderSurname
		{
			get { return CardHolderName.HolderSurname.ToString(); }
		}

		public DriverActivityDataFile GetDriverActivityDataFile()
		{
			// Gen1 is "0504" and Gen2 is "050402", the key with appendix 02.
			return (DriverActivityDataFile)FindFile(DriverActivityDataFile.FileIDString, "050402");
		}

		public VehiclesUsedFile GetVehiclesUsedFile()
		{
			return (VehiclesUsedFile)FindFile("0505", "050502");
		}

		public SpecificConditionsFile GetSpecificConditionsFile()
		{
			return (SpecificConditionsFile)FindFile("0522", "052202");
		}
	}

	public class CompanyCardMasterFile : SmartcardMasterFile
	{
		public override TachoFileType TachoFileType
		{
			get { return TachoFileType.CompanyCard; }
		}
	}

	/// <summary>
	/// DF Tachograph (0500), the card application.
	/// </summary>
	public class TachographApplicationFile : DedicatedFile
	{
		public static string FileIDString = "0500";

		internal TachographApplicationFile()
			: base(FileIDString)
		{
		}

		/// <summary>
		/// Adds an EF to read; a negative size leaves the size to be found when it is read.
		/// </summary>
		internal void AddFile(ElementaryFile file, int expectedSize)
		{
			// With a negative size, ExpectedSize keeps whatever value the file already had.
			if (expectedSize >= 0)
			{
				file.ExpectedSize = expectedSize;
			}
			Files.Add(file);
		}

		internal void AddFile(int intFileID, int expectedSize, bool hasSignature)
		{
			AddFile(new ElementaryFile(intFileID) { HasSignature = hasSignature }, expectedSize);
		}
	}

	/// <summary>
	/// The application DF of a driver card. It holds the EFs of the Gen1 application and, on a
	/// Gen2 card, those of the Gen2 application (keys with appendix 02), sized from each
	/// application's identification.
	/// </summary>
	public class DriverTachographFile : TachographApplicationFile
	{
		public DriverTachographFile(DriverCardApplicationIdentificationFile applicationIdentification,
		                            DriverCardApplicationIdentificationFile g2ApplicationIdentification)
		{
			DriverCardApplicationIdentificationFile g1 = applicationIdentification;
			// Without a Gen1 identification, no Gen1 EFs are added.
			if (g1 != null)
			{
				AddFile(0xC10000, 194, false);
				AddFile(0xC10800, 194, false);
				Files.Add(g1);
				AddFile(new DriverCardIdentificationFile(), 143);
				AddFile(new DriverCardDownloadFile(this), 4);
				AddFile(0x052100, 53, true);
				// Event records are 24 bytes each, over 6 event types in Gen1. For example, 12
				// events per type gives 6*12*24 = 1728 bytes.
				AddFile(0x050200, 6 * g1.NoOfEventsPerType * 24, true);
				AddFile(0x050300, 2 * g1.NoOfFaultsPerType * 24, true);
				// Four bytes of oldest and newest pointers precede the cyclic buffer. For example,
				// an activity structure length of 13776 gives 13780.
				AddFile(new DriverActivityDataFile(), 4 + g1.ActivityStructureLength);
				// A 2-byte pointer precedes 31-byte records. For example, 84 records give 2 +
				// 84*31 = 2606 bytes.
				AddFile(new VehiclesUsedFile(0x00), 2 + g1.NoOfCardVehicleRecords * 31);
				AddFile(0x050600, 1 + g1.NoOfCardPlaceRecords * 10, true);
				AddFile(0x050700, 19, true);
				AddFile(0x050800, 46, true);
				// Gen1 uses a fixed 56 records of 5 bytes, which is 280 bytes.
				AddFile(new SpecificConditionsFile(0x00), 280);
			}
			DriverCardApplicationIdentificationFile g2 = g2ApplicationIdentification;
			if (g2 != null)
			{
				// The Gen2 certificates are TLV coded; their size is found when they are read.
				AddFile(0xC10002, -1, false);
				AddFile(0xC10102, -1, false);
				AddFile(0xC10802, -1, false);
				AddFile(0xC10902, -1, false);
				Files.Add(g2);
				AddFile(new G2_DriverCardIdentificationFile(), 143);
				// Gen2 uses a plain ElementaryFile for the card download EF, not the typed
				// download file.
				AddFile(0x050E02, 4, true);
				AddFile(0x052102, 53, true);
				// Gen2 counts 11 event types, so 12 events per type give 11*12*24 = 3168 bytes.
				AddFile(0x050202, 11 * g2.NoOfEventsPerType * 24, true);
				AddFile(0x050302, 2 * g2.NoOfFaultsPerType * 24, true);
				AddFile(new G2_DriverActivityDataFile(), 4 + g2.ActivityStructureLength);
				// Gen2 records are 48 bytes because they carry the VIN, matching the record size
				// VehiclesUsedFile uses when parsing.
				AddFile(new VehiclesUsedFile(0x02), 2 + g2.NoOfCardVehicleRecords * 48);
				AddFile(0x050602, 2 + g2.NoOfCardPlaceRecords * 21, true);
				AddFile(0x050702, 19, true);
				AddFile(0x050802, 46, true);
				// Gen2 sizes this EF from its own count, with a 2-byte pointer before the 5-byte
				// records.
				AddFile(new SpecificConditionsFile(0x02), 2 + g2.NoOfSpecificConditionRecords * 5);
				AddFile(0x052302, 2 + g2.NoOfCardVehicleUnitRecords * 10, true);
				// Like the vehicle unit EF above, this one is a 2-byte pointer followed by
				// fixed-size records, here of 18 bytes.
				AddFile(0x052402, 2 + g2.NoOfGNSSADRecords * 18, true);
			}
		}
	}
}
