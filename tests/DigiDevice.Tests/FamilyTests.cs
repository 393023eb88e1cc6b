using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Valnenix.digiDevice;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.TestData;
using Xunit;

namespace DigiDevice.Tests
{
	/// <summary>
	/// The other device families of DeviceManager as a caller uses them: card readers (a digicard reader
	/// stand-in, and the card stand-in in pcscd's second virtual reader), licence dongles, and a digiblu
	/// downloader on a socat serial pair with the VU stand-in behind it.
	/// </summary>
	public class FamilyTests
	{
		private static readonly byte[] Card = TachoFileBuilder.DriverCard(false);

		[Fact]
		public void CardInDigicardReaderIsReadWithProgress()
		{
			string cardFile = Temporary(Card);
			using (var digicard = new DigivuStandIn("--card \"" + cardFile + "\""))
			{
				Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "127.0.0.1:" + digicard.Port);
				AssertCardRead(WaitFor(() => DeviceManager.CardReaders.Cast<CardReader>().FirstOrDefault(r => r.CardReaderType == CardReaderType.digicard)));
			}
			File.Delete(cardFile);
		}

		[Fact]
		public void CardInPcscReaderIsReadWithProgress()
		{
			string cardFile = Temporary(Card);
			string emulator = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CardEmulator.exe");
			using (new StandIn("mono", "\"" + emulator + "\" \"" + cardFile + "\" 35964", "card inserted"))
				AssertCardRead(WaitFor(() => DeviceManager.CardReaders.Cast<CardReader>().FirstOrDefault(r => r.CardReaderType == CardReaderType.PCSC && r.Name.EndsWith(" 01"))));
			File.Delete(cardFile);
		}

		[Fact]
		public void LicenceDongleConnectsAndListsItsLicences()
		{
			using (var dongle = new DigivuStandIn("--licence-dongle"))
			{
				Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "127.0.0.1:" + dongle.Port);
				LicenceDongle licenceDongle = WaitFor(() => DeviceManager.LicenceDongles.Cast<LicenceDongle>().FirstOrDefault());

				Assert.Equal("30000123", licenceDongle.SerialNumber);
				Assert.Empty(licenceDongle.Licences);
			}
		}

		[Fact]
		public void DigibluDownloadsTheVuIntoFilesTheReaderReadsBack()
		{
			byte[] vu = TachoFileBuilder.VuDownload(false).Concat(TechnicalData()).ToArray();
			string folder = Path.Combine(Path.GetTempPath(), "digiblu-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			string vuFile = Path.Combine(folder, "vu.ddd"), port = Path.Combine(folder, "vu");
			using (new StandIn("socat", string.Format("pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", Path.Combine(folder, "BTHENUM-DIGIBLU_12000042"), port), null))
			{
				File.WriteAllBytes(vuFile, vu);
				WaitFor(() => File.Exists(port) ? port : null);
				using (new StandIn("mono", string.Format("\"{0}\" \"{1}\" \"{2}\"", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VuStandIn.exe"), port, vuFile), "listening"))
				{
					Environment.SetEnvironmentVariable(ObveRix.Utilities.DeviceInterfaceSearcher.FolderVariable, folder);
					DirectDownloader downloader = WaitFor(() => DeviceManager.DirectDownloaders.Cast<DirectDownloader>().FirstOrDefault());
					try
					{
						Download(downloader, vu, folder);
					}
					finally
					{
						DeviceManager.DirectDownloaders.RemoveConnection(downloader.ConnectionPath);
						// Its finaliser waits for workers whose completion the ending test host never delivers.
						GC.SuppressFinalize(DeviceManager.DirectDownloaders);
					}
				}
			}
			Environment.SetEnvironmentVariable(ObveRix.Utilities.DeviceInterfaceSearcher.FolderVariable, null);
			Directory.Delete(folder, true);
		}

		/// <summary>
		/// The download of the VU's overview, all its activity days and technical data, written to a file
		/// and read back.
		/// </summary>
		private static void Download(DirectDownloader downloader, byte[] vu, string folder)
		{
			WaitFor(() => downloader.StaticKLineInfo);
			var complete = new TaskCompletionSource<DownloadCompleteEventArgs>();
			var progress = new List<int>();
			downloader.DownloadProgress += (s, e) => progress.Add(e.Bytes);
			downloader.DownloadComplete += (s, e) => complete.TrySetResult(e);

			downloader.DownloadVehicleUnit(new DownloadOptions { Activities = (byte)DownloadOptions.ActivitiesOptions.All });

			DownloadCompleteEventArgs result = Usb.Wait(complete, 60);
			Assert.Null(result.Error);
			string downloaded = Path.Combine(folder, "downloaded.ddd");
			File.WriteAllBytes(downloaded, Assert.Single(result.Files));
			var file = (VUDownloadMasterFile)new VehicleUnitFileReader(new DigitalTachoFileReaderSourceDeviceInfo { FileName = downloaded }).Read();
			Assert.Equal(TachoFileBuilder.Vin, file.VehicleIdentificationNumber);
			Assert.Equal(TachoFileBuilder.Vehicle1, file.VehicleRegistrationNumber.VehicleRegistrationNumber.Trim());
			Assert.Equal(vu, file.Contents);
			Assert.Equal(vu.Length, progress.Last());
		}

		/// <summary>
		/// The card's data files, as tag and contents, are what the reader gives; its progress tells the
		/// card's size and the holder's name while the files come.
		/// </summary>
		private static void AssertCardRead(CardReader reader)
		{
			var progress = new List<Tuple<string, int, int>>();
			reader.CardReadProgress += (s, e) => progress.Add(Tuple.Create(e.Status, e.Maximum, e.Value));
			EquipmentType type;

			byte[] contents = reader.GetTachographCardContents(out type);

			Assert.Equal(EquipmentType.DriverCard, type);
			Assert.Equal(Files(Card).Where(f => (f.Key & 0xFF) == 0).OrderBy(f => f.Key), Files(contents).OrderBy(f => f.Key));
			Assert.Contains(progress, p => p.Item2 > 0 && p.Item3 > 0 && p.Item1.Contains(TachoFileBuilder.Surname));
		}

		/// <summary>The blocks of a card file: tag (file ID and appendix) and value.</summary>
		private static IEnumerable<KeyValuePair<int, string>> Files(byte[] card)
		{
			for (int i = 0, length; i + 5 <= card.Length; i += 5 + length)
			{
				length = card[i + 3] << 8 | card[i + 4];
				yield return new KeyValuePair<int, string>(card[i] << 16 | card[i + 1] << 8 | card[i + 2], BitConverter.ToString(card, i + 5, length));
			}
		}

		/// <summary>
		/// TREP 05 of a generation 1 VU: identification (manufacturer name, part number, software
		/// version), paired sensor, one calibration with its next calibration date, signature.
		/// </summary>
		private static byte[] TechnicalData()
		{
			var data = new byte[2 + 116 + 20 + 1 + 167 + 128];
			data[0] = 0x76;
			data[1] = 0x05;
			data[2] = 1;
			System.Text.Encoding.ASCII.GetBytes("STAND-IN VU".PadRight(35)).CopyTo(data, 3);
			System.Text.Encoding.ASCII.GetBytes("1381.1234567890".PadRight(16)).CopyTo(data, 2 + 72);
			System.Text.Encoding.ASCII.GetBytes("0201").CopyTo(data, 2 + 96);
			data[2 + 136] = 1;
			uint next = (uint)(new DateTime(2027, 3, 1, 0, 0, 0, DateTimeKind.Utc) - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds;
			BitConverter.GetBytes(next).Reverse().ToArray().CopyTo(data, 2 + 137 + 163);
			return data;
		}

		private static string Temporary(byte[] contents)
		{
			string path = Path.GetTempFileName();
			File.WriteAllBytes(path, contents);
			return path;
		}

		/// <summary>A stand-in program, running until disposed; it is ready once its first line says so.</summary>
		private sealed class StandIn : IDisposable
		{
			private readonly Process process;

			public StandIn(string program, string arguments, string ready)
			{
				process = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardOutput = ready != null });
				if (ready != null && !(process.StandardOutput.ReadLine() ?? "").Contains(ready))
				{
					Dispose();
					throw new InvalidOperationException(program + " " + arguments + " did not start");
				}
			}

			public void Dispose()
			{
				if (!process.HasExited)
					process.Kill();
				process.WaitForExit();
			}
		}

		private static T WaitFor<T>(Func<T> find, int seconds = 30) where T : class
		{
			for (int i = 0; i < seconds * 5; i++, Thread.Sleep(200))
			{
				T found = find();
				if (found != null)
					return found;
			}
			throw new TimeoutException("the device did not come");
		}
	}
}
