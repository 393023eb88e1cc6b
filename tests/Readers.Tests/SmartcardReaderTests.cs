using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.GarnoVan;
using Valvatec.TestData;
using Xunit;

namespace Readers.Tests
{
	/// <summary>
	/// Driver cards read through SmartcardReader.Singleton the way MainController drives it: start
	/// the reader, a card goes in (the card emulator connects to pcscd's vpcd reader), the read
	/// completes, the download date is written back, the card comes out. pcscd must be running.
	/// </summary>
	public class SmartcardReaderTests : IDisposable
	{
		private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(60);

		private readonly SmartcardReader mReader = SmartcardReader.Singleton;
		private readonly string mCardFile = Path.Combine(Path.GetTempPath(), "card-" + Guid.NewGuid().ToString("N") + ".ddd");
		private readonly List<string> mEvents = new List<string>();
		private readonly ManualResetEvent mReadDone = new ManualResetEvent(false);
		private readonly ManualResetEvent mRemoved = new ManualResetEvent(false);
		private Process mEmulator;
		private byte[] mDownloadDate;
		private bool mDownloadDateWritten;

		public SmartcardReaderTests()
		{
			mReader.DeviceInserted += OnDeviceInserted;
			mReader.FileReadProgress += OnFileReadProgress;
			mReader.DeviceReadComplete += OnDeviceReadComplete;
			mReader.DeviceException += OnDeviceException;
			mReader.DeviceRemoved += OnDeviceRemoved;
		}

		[Fact]
		public void Generation1CardIsReadAndItsDownloadDateWrittenBack()
		{
			byte[] card = TachoFileBuilder.DriverCard(false);
			ReadCard(card);

			AssertDriverCardRead(card, IdentificationFile.FileIDString);
			AssertDownloadDateOnCard();

			// Card out: the reader reports the removal of a card it has read.
			RemoveCard();
			Assert.True(mRemoved.WaitOne(Timeout));
		}

		[Fact]
		public void Generation2CardIsReadWithBothApplications()
		{
			byte[] card = TachoFileBuilder.DriverCard(true);
			ReadCard(card);

			AssertDriverCardRead(card, IdentificationFile.FileIDString);
			Assert.Contains("file:" + G2_IdentificationFile.FileIDString, mEvents);
			Assert.NotNull(((DedicatedFile)mReader.MasterFile.Files[TachographApplicationFile.FileIDString]).Files["050402"]);
			AssertDownloadDateOnCard();
		}

		[Fact]
		public void CardWithoutTachographApplicationRaisesNotRecognised()
		{
			// EF ICC and EF IC only: a chip card, but no DF Tachograph.
			byte[] card = TachoFileBuilder.DriverCard(false).Take(5 + 25 + 5 + 8).ToArray();
			ReadCard(card);

			Assert.Contains(mEvents, e => e.StartsWith("exception:" + typeof(UnknownDigitalFileTypeException).Name));
			Assert.DoesNotContain("complete", mEvents);
			Assert.Null(mReader.MasterFile);
		}

		private void ReadCard(byte[] card)
		{
			File.WriteAllBytes(mCardFile, card);
			Assert.True(mReader.StartSourceDevice(), "no PC/SC reader: is pcscd with vsmartcard-vpcd running?");
			string emulator = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CardEmulator.exe");
			mEmulator = Process.Start(new ProcessStartInfo("mono", "\"" + emulator + "\" \"" + mCardFile + "\"") { UseShellExecute = false });
			Assert.True(mReadDone.WaitOne(Timeout), "the card read did not end: " + string.Join(" ", mEvents));
		}

		private void AssertDriverCardRead(byte[] card, string identificationFileID)
		{
			Assert.True(mReader.MasterFile is DriverCardMasterFile, string.Join(" ", mEvents));
			DriverCardMasterFile master = (DriverCardMasterFile)mReader.MasterFile;
			Assert.Equal(TachoFileBuilder.Surname, master.DriverCardHolderSurname.Trim());
			Assert.Equal(TachoFileBuilder.FirstNames, master.DriverCardHolderFirstnames.Trim());
			Assert.Equal(TachoFileBuilder.CardNumber, master.DriverCardNumber.Trim());
			Assert.Equal(new[] { 1, 2, 3, 5 }, master.GetDriverActivityDataFile().CardActivityDailyRecords
			                                          .Select(r => (int)(r.ActivityRecordDate - TachoFileBuilder.WeekStart).TotalDays));
			Assert.Equal(FindEF(card, 0x050400), master.GetDriverActivityDataFile().Contents);

			// The screens: a file's progress starts before it is finished; the summary is built from
			// the identification before the activity is added to it; then the read completes.
			int inserted = mEvents.IndexOf("inserted");
			int identification = mEvents.IndexOf("file:" + identificationFileID);
			int activity = mEvents.IndexOf("file:" + DriverActivityDataFile.FileIDString);
			int complete = mEvents.IndexOf("complete");
			Assert.True(0 <= inserted && inserted < identification && identification < activity && activity < complete, string.Join(" ", mEvents));
			foreach (string finished in mEvents.Take(complete).Where(e => e.StartsWith("file:")))
			{
				Assert.InRange(mEvents.IndexOf("start:" + finished.Substring(5)), inserted, mEvents.IndexOf(finished));
			}
		}

		private void AssertDownloadDateOnCard()
		{
			Assert.True(mDownloadDateWritten);
			Assert.Equal(mDownloadDate, FindEF(File.ReadAllBytes(mCardFile), 0x050E00));
			DedicatedFile application = (DedicatedFile)mReader.MasterFile.Files[TachographApplicationFile.FileIDString];
			Assert.Equal(mDownloadDate, application.Files["050E"].Contents);
		}

		// The value of the EF with the given tag in a card download file.
		private static byte[] FindEF(byte[] card, int tag)
		{
			for (int pos = 0; pos + 5 <= card.Length; pos += 5 + ((card[pos + 3] << 8) | card[pos + 4]))
			{
				if (((card[pos] << 16) | (card[pos + 1] << 8) | card[pos + 2]) == tag)
				{
					return card.Skip(pos + 5).Take((card[pos + 3] << 8) | card[pos + 4]).ToArray();
				}
			}
			return null;
		}

		private void RemoveCard()
		{
			if (mEmulator != null && !mEmulator.HasExited)
			{
				mEmulator.Kill();
				mEmulator.WaitForExit();
			}
		}

		private void OnDeviceInserted(object sender, EventArgs e)
		{
			Record("inserted");
		}

		private void OnFileReadProgress(object sender, FileReadProgressEventArgs e)
		{
			if (e.ReadState == FileReadState.ReadStart && !e.IsSignature)
			{
				Record("start:" + e.FileIDString);
			}
			else if (e.ReadState == FileReadState.ReadFinish && e.FileRead != null)
			{
				Record("file:" + e.FileRead.FileIDHexString);
			}
		}

		// As MainController: write the download date (seconds since 1970, big-endian) to the card
		// and, once written, into the read file.
		private void OnDeviceReadComplete(object sender, DeviceReadCompleteEventArgs e)
		{
			Record("complete");
			byte[] date = BitConverter.GetBytes((int)(DateTime.UtcNow - new DateTime(1970, 1, 1)).TotalSeconds);
			Array.Reverse(date);
			mDownloadDate = date;
			mDownloadDateWritten = mReader.WriteDownloadDate(date);
			if (mDownloadDateWritten)
			{
				DedicatedFile application = (DedicatedFile)mReader.MasterFile.Files[TachographApplicationFile.FileIDString];
				application.Files["050E"].Contents = date;
			}
			mReadDone.Set();
		}

		// A failed read ends with an exception event that carries nothing.
		private void OnDeviceException(object sender, SourceDeviceExceptionEventArgs e)
		{
			Record("exception:" + (e == null ? "end" : e.SmartcardException.GetType().Name + "(" + e.SmartcardException.Message + ")"));
			if (e == null)
			{
				mReadDone.Set();
			}
		}

		private void OnDeviceRemoved(object sender, EventArgs e)
		{
			Record("removed");
			mRemoved.Set();
		}

		private void Record(string e)
		{
			lock (mEvents)
			{
				mEvents.Add(e);
			}
		}

		public void Dispose()
		{
			RemoveCard();
			mReader.DeviceInserted -= OnDeviceInserted;
			mReader.FileReadProgress -= OnFileReadProgress;
			mReader.DeviceReadComplete -= OnDeviceReadComplete;
			mReader.DeviceException -= OnDeviceException;
			mReader.DeviceRemoved -= OnDeviceRemoved;
			mReader.Dispose();
			File.Delete(mCardFile);
			// vpcd notices the card is out within its poll time; the next test starts with no card.
			Thread.Sleep(1500);
		}
	}
}
