/*
 * Feeds TachoFileBuilder's driver card and VU download bytes to the card, plain-file and
 * vehicle-unit readers. It checks the parsed holder fields, the generation-one and generation-two
 * file trees, file type detection from contents, that an edited EF is carried into the master
 * file's Contents and survives a re-read, and the XML output. Most tests go through ReadCard and
 * then work only on the returned master file.
 */
using System;
using System.IO;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.DigitalTachograph.Entities.Generation;
using Valvatec.TestData;
using Xunit;

namespace Entities.Tests
{
	public class CardFileTests
	{
		/// <summary>
		/// The using disposes the reader as soon as Read returns, and callers keep using the master
		/// file after that.
		/// </summary>
		private static DriverCardMasterFile ReadCard(byte[] contents)
		{
			using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = contents }))
			{
				return (DriverCardMasterFile)reader.Read();
			}
		}

		[Fact]
		public void CardFileReadsIntoDriverCardMasterFile()
		{
			DriverCardMasterFile card = ReadCard(TachoFileBuilder.DriverCard(false));

			Assert.Equal(TachoFileType.DriverCard, card.TachoFileType);
			Assert.Equal(TachoFileBuilder.FirstNames, card.DriverCardHolderFirstnames);
			Assert.Equal(TachoFileBuilder.Surname, card.DriverCardHolderSurname);
			Assert.Equal(TachoFileBuilder.CardNumber, card.DriverCardNumber);
			Assert.Equal(TachoFileBuilder.IssuingMemberState, card.DriverCardIdentification.CardIssuingMemberState.IntValue);
			// The card has days 3, 4, 5 and 7. The gap on day 6 is the Friday without a card
			// record in BusinessObjectsTests.
			DriverActivityDataFile activity = (DriverActivityDataFile)card.GetDriverActivityDataFile().Clone();
			Assert.Equal(new[] { 3, 4, 5, 7 }, activity.CardActivityDailyRecords.Select(d => d.ActivityRecordDate.Day));
		}

		[Fact]
		public void ChangedDownloadDateSurvivesContentsAndReRead()
		{
			// true builds the generation-two card; the test expects Contents to give back these
			// exact bytes before anything is changed.
			byte[] original = TachoFileBuilder.DriverCard(true);
			DriverCardMasterFile card = ReadCard(original);
			Assert.Equal(original, card.Contents);

			// As the program does after writing the download date to the card.
			byte[] downloadDate = { 0x6A, 0x00, 0x00, 0x01 };
			// card.Files is keyed by FileIDString. The child EF "050E" sits in the application's
			// own Files and is cast to DriverCardDownloadFile.
			DriverTachographFile application = (DriverTachographFile)card.Files[TachographApplicationFile.FileIDString];
			((DriverCardDownloadFile)application.Files["050E"]).Contents = downloadDate;

			// Re-reading card.Contents shows that the new EF value was carried into the
			// reassembled bytes, not only into the object.
			DriverCardMasterFile reRead = ReadCard(card.Contents);
			DriverCardDownloadFile download = (DriverCardDownloadFile)((DedicatedFile)reRead[TachographApplicationFile.FileIDString])["050E"];
			Assert.Equal(downloadDate, download.Contents);
			Assert.Equal(128, download.FileSignature.Length);
			// The overall length is unchanged, and the signature is still 128 bytes after the
			// edit.
			Assert.Equal(original.Length, reRead.Contents.Length);
		}

		[Fact]
		public void GenerationIsToldByTheAppendixOfTheTags()
		{
			DriverCardMasterFile g1 = ReadCard(TachoFileBuilder.DriverCard(false));
			DriverCardMasterFile g2 = ReadCard(TachoFileBuilder.DriverCard(true));
			DedicatedFile g1Application = (DedicatedFile)g1[TachographApplicationFile.FileIDString];
			DedicatedFile g2Application = (DedicatedFile)g2[TachographApplicationFile.FileIDString];

			// The indexer returns null for an ID the tree lacks, as the generation-one application
			// has no G2 identification file.
			Assert.Null(g1Application[G2_IdentificationFile.FileIDString]);
			// The generation-two application holds both the first-generation identification file
			// and the G2 one, each under its own FileIDString.
			Assert.IsType<DriverCardIdentificationFile>(g2Application[IdentificationFile.FileIDString]);
			G2_DriverCardIdentificationFile g2Identification = Assert.IsType<G2_DriverCardIdentificationFile>(g2Application[G2_IdentificationFile.FileIDString]);
			Assert.Equal(GenerationEnum.GenerationTwo, g2Identification.Generation);
			Assert.Equal(TachoFileBuilder.CardNumber, g2Identification.DriverCardIdentification.CardNumber.ToString());
			Assert.Equal(64, g2Identification.FileSignature.Length);
			Assert.IsType<G2_DriverActivityDataFile>(g2Application["050402"]);
		}

		[Fact]
		public void FileTypeIsDetectedFromContents()
		{
			byte[] card = TachoFileBuilder.DriverCard(false);
			byte[] vu = TachoFileBuilder.VuDownload(false);
			// Two bytes are put in front of the card bytes. Detection then reports OPTACSmartcard,
			// and ReadCard still finds the holder behind them.
			byte[] optacCard = new byte[] { 0x01, 0x02 }.Concat(card).ToArray();

			Assert.Equal(TachoFileType.Card, DigitalFile.GetSmartcardOrVUFileTypeFromContents(card));
			Assert.Equal(TachoFileType.VehicleUnit, DigitalFile.GetSmartcardOrVUFileTypeFromContents(vu));
			Assert.Equal(TachoFileType.VehicleUnit, DigitalFile.GetSmartcardOrVUFileTypeFromContents(TachoFileBuilder.VuDownload(true)));
			Assert.Equal(TachoFileType.OPTACSmartcard, DigitalFile.GetSmartcardOrVUFileTypeFromContents(optacCard));
			// The same two-byte prefix in front of VU bytes is detected as OPTACVehicleUnit.
			Assert.Equal(TachoFileType.OPTACVehicleUnit, DigitalFile.GetSmartcardOrVUFileTypeFromContents(new byte[] { 0, 0 }.Concat(vu).ToArray()));
			Assert.Equal(TachoFileType.Unknown, DigitalFile.GetSmartcardOrVUFileTypeFromContents(new byte[] { 0x76, 0x10, 0, 0, 0 }));
			// An empty array gives Unknown rather than an exception.
			Assert.Equal(TachoFileType.Unknown, DigitalFile.GetSmartcardOrVUFileTypeFromContents(new byte[0]));

			// A reader given the prefixed file reads the card behind the prefix.
			Assert.Equal(TachoFileBuilder.Surname, ReadCard(optacCard).DriverCardHolderSurname);
		}

		[Fact]
		public void OpenedFileIsReadByNameAndTypedByContents()
		{
			// The temp file is deleted in finally, so a failed assert does not leave it behind.
			string path = Path.GetTempFileName();
			try
			{
				File.WriteAllBytes(path, TachoFileBuilder.DriverCard(false));
				DigitalTachoFileReaderSourceDeviceInfo info = new DigitalTachoFileReaderSourceDeviceInfo { FileName = path };
				// DigitalTachoFileReader reads the file by FileName into a generic MasterFile. The
				// type is then set on the same info from its contents, and a card reader given
				// that info returns DriverCardMasterFile, while VehicleUnitFileReader throws
				// UnknownDigitalFileTypeException.
				MasterFile raw = (MasterFile)new DigitalTachoFileReader(info).Read();
				info.TachoFileType = DigitalFile.GetSmartcardOrVUFileTypeFromContents(raw.Contents);

				Assert.Equal(TachoFileType.Smartcard, info.TachoFileType);
				Assert.IsType<DriverCardMasterFile>(new DigitalTachoCardFileReader(info).Read());
				Assert.Throws<UnknownDigitalFileTypeException>(() => new VehicleUnitFileReader(info).Read());
			}
			finally
			{
				File.Delete(path);
			}
		}

		[Fact]
		public void VuFileGivesRegistrationAndVin()
		{
			// Both generations must give the same registration and VIN. Only Generation follows
			// the flag.
			foreach (bool generation2 in new[] { false, true })
			{
				VUDownloadMasterFile vu = (VUDownloadMasterFile)new VehicleUnitFileReader(
					new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = TachoFileBuilder.VuDownload(generation2) }).Read();

				Assert.Equal(TachoFileType.DownloadFile, vu.TachoFileType);
				Assert.Equal(TachoFileBuilder.Vehicle1, vu.VehicleRegistrationNumber.ToString());
				Assert.Equal(TachoFileBuilder.Vin, vu.VehicleIdentificationNumber);
				Assert.Equal(generation2 ? GenerationEnum.GenerationTwo : GenerationEnum.GenerationOne, vu.Generation);
			}
		}

		[Fact]
		public void MasterFileWritesXmlUnderTheDirectory()
		{
			// A directory with a GUID name keeps runs apart, and the finally block deletes it with
			// its contents.
			string directory = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(directory);
			try
			{
				// The name is passed with a leading backslash, and the check below expects
				// holder.xml directly inside directory.
				ReadCard(TachoFileBuilder.DriverCard(false)).WriteXml(directory, "\\holder.xml");

				string xml = File.ReadAllText(Path.Combine(directory, "holder.xml"));
				Assert.Contains("FileID=\"0520\"", xml);
			}
			finally
			{
				Directory.Delete(directory, true);
			}
		}
	}
}
