/*
 * Checks that AddDownload picks the download type from the file's bytes. Card bytes give a
 * DriverCardDownloadInfo with holder fields, dates and tacho records, VU bytes give a
 * VuDownloadInfo, and unrecognised bytes return null without adding an entry.
 */
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly;
using Valvatec.TestData;
using Xunit;

namespace Library.Tests
{
    public class DownloadsTests
    {
        [Fact]
        public void ACardFileBecomesADriverCardDownloadWithItsRecords()
        {
            Downloads downloads = Downloads.NewDownloads();

            // The depot ID 10 passed here comes back as DownloadDepotId, as the VU test checks.
            DriverCardDownloadInfo card = (DriverCardDownloadInfo)downloads.AddDownload(new DigitalFile { Contents = TachoFileBuilder.DriverCard(false) }, "card.ddd", 10, 3);

            Assert.Same(card, downloads.Single());
            Assert.Equal("Driver card", card.FileType);
            Assert.Equal(TachoFileBuilder.FirstNames, card.CardHolderFirstNames);
            Assert.Equal(TachoFileBuilder.CardNumber, card.CardNumber);
            // AllDates holds only the card's own days, Week+1, 2, 3 and 5. The empty Week+4 is not
            // included.
            Assert.Equal(new[] { 1, 2, 3, 5 }.Select(d => TachoFileBuilder.WeekStart.AddDays(d)), card.AllDates);
            Assert.Equal(4, card.TachoRecords.Count);
            Assert.Equal(TachoFileBuilder.DriverIdentification, DriverCardDownloadInfo.GetDriverIdentification(TachoFileBuilder.DriverCard(false)));
        }

        [Fact]
        public void AVehicleUnitFileBecomesAVuDownload()
        {
            VuDownloadInfo vu = (VuDownloadInfo)Downloads.NewDownloads().AddDownload(new DigitalFile { Contents = TachoFileBuilder.VuDownload(false) }, "unit.ddd", 10, 3);

            Assert.Equal("Vehicle unit", vu.FileType);
            Assert.Equal(10, vu.DownloadDepotId);
            Assert.NotNull(vu.VuMasterFile);
        }

        [Fact]
        public void AnUnknownFileIsNotAdded()
        {
            Downloads downloads = Downloads.NewDownloads();

            // Six bytes that detection does not recognise give null, and nothing is added to the
            // collection.
            Assert.Null(downloads.AddDownload(new DigitalFile { Contents = new byte[] { 1, 2, 3, 4, 5, 6 } }, "other.bin", 10, 3));
            Assert.Empty(downloads);
        }
    }
}
