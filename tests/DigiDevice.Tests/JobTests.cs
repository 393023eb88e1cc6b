using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using ObveRix.Cryptography;
using Valnenix.digiDevice;
using Valnenix.digiDevice.Files;
using Valvatec.TestData;
using Xunit;

namespace DigiDevice.Tests
{
	/// <summary>
	/// The program's digivu jobs, through its digivu reader as MainController starts it and through
	/// the device as SettingsForm and FirmwareProgress use it, against the digivu stand-in.
	/// </summary>
	public class JobTests
	{
		/// <summary>
		/// Static, so every test writes the same VU and card bytes to the SD card and compares
		/// against them.
		/// </summary>
		private static readonly byte[] VuFile = TachoFileBuilder.VuDownload(false);
		private static readonly byte[] CardFile = TachoFileBuilder.DriverCard(false);

		private static KeyValuePair<string, byte[]> SdFile(string name, byte[] contents)
		{
			return new KeyValuePair<string, byte[]>(name, contents);
		}

		[Fact]
		public void NewFilesAreReadWithProgressAndNamedThenNotReadAgain()
		{
			// notes.txt is not a tachograph file; the expected count of 2 means only the two .ddd
			// files are read.
			using (var digivu = new DigivuStandIn("", SdFile("a.ddd", VuFile), SdFile("b.ddd", CardFile), SdFile("notes.txt", new byte[700])))
			using (var reader = new Reader())
			{
				Usb.Plug(digivu.Port);

				Assert.Equal(2, Usb.Wait(reader.ReadComplete));
				// The name carries the last-write time that DigivuStandIn set on each SD file, in
				// the yyyyMMdd_HHmm format.
				string date = DigivuStandIn.Downloaded.ToString("yyyyMMdd_HHmm");
				// The VU file gets an M_ name with registration and VIN, and the card file a C_
				// name with surname and card number; the order is a.ddd, then b.ddd.
				Assert.Equal(new[] { "M_" + date + "_" + TachoFileBuilder.Vehicle1 + "_" + TachoFileBuilder.Vin + ".DDD", "C_" + date + "_" + TachoFileBuilder.Surname + "_" + TachoFileBuilder.CardNumber + ".DDD" },
					reader.Files.Select(f => f.OriginalFilename));
				Assert.Equal(VuFile, reader.Files[0].File.Contents);
				Assert.Equal(CardFile, reader.Files[1].File.Contents);
				Assert.Contains(100, reader.Progress);
				Assert.Empty(reader.LowFreeSpace);

				// Reconnect returns the count of the second read, so 0 shows that files already
				// read are skipped, and Files stays at two entries.
				Assert.Equal(0, reader.Reconnect(digivu.Port));
				Assert.Equal(2, reader.Files.Count);
			}
		}

		[Fact]
		public void DeviceInMassStorageModeIsSwitchedOutOfItRebootedAndRead()
		{
			using (var digivu = new DigivuStandIn("--mass-storage", SdFile("a.ddd", VuFile)))
			using (var reader = new Reader())
			{
				Usb.Plug(digivu.Port);

				Assert.Equal(1, Usb.Wait(reader.ReadComplete));
				Assert.Contains("rebooting", digivu.Console.ToString());
				var configuration = (digivu2Configuration)reader.Source.CurrentDevice.DeviceConfiguration;
				Assert.False(configuration.MassStorageControl.Enabled);
				Assert.Equal(VuFile, reader.Files.Single().File.Contents);
			}
		}

		[Fact]
		public void DownloadSettingsAreReadChangedAndReadBack()
		{
			using (var digivu = new DigivuStandIn())
			using (var reader = new Reader())
			{
				Usb.Plug(digivu.Port);
				// The first read must complete before CurrentDevice is set and its configuration
				// can be used.
				Usb.Wait(reader.ReadComplete);

				// SettingsForm: devices without the digital signature keep their settings in the VU
				// download options and the configuration's extended options, found by name.
				Device device = reader.Source.CurrentDevice;
				DeviceConfiguration config = device.DeviceConfiguration;
				Assert.False(device.IsFeatureSupported(Feature.DigitalSignature));
				// ExtendedOptions is found by reflection, through a property named like the enum,
				// because the configuration's concrete type depends on the device.
				var extendedOptions = config.GetType().GetProperty(nameof(ExtendedOptions));
				// By default TREP02 is Since and the DriverCard flag is clear, so the changes
				// below are visible after the read back.
				Assert.Equal(VUDownloadOptions.TREP02.Since, device.VUDownloadOptions.Custom.TREP02);
				Assert.Equal(0, (int)((ExtendedOptions)extendedOptions.GetValue(config) & ExtendedOptions.DriverCard));

				VUDownloadOptions downloadOptions = device.VUDownloadOptions;
				// A raw enum value is stored to show that the number itself goes to the device and
				// comes back unchanged.
				downloadOptions.Custom.TREP02 = (VUDownloadOptions.TREP02)28;
				downloadOptions.Custom.TREP04 = true;
				extendedOptions.SetValue(config, (ExtendedOptions)extendedOptions.GetValue(config) | ExtendedOptions.DriverCard);
				// The configuration is assigned back before the download options; both setters
				// write to the device.
				device.DeviceConfiguration = config;
				device.VUDownloadOptions = downloadOptions;

				reader.Reconnect(digivu.Port);
				device = reader.Source.CurrentDevice;
				Assert.Equal((VUDownloadOptions.TREP02)28, device.VUDownloadOptions.Custom.TREP02);
				Assert.True(device.VUDownloadOptions.Custom.TREP04);
				Assert.False(device.VUDownloadOptions.Custom.TREP05);
				// The options are read back by name through the source; besides the DriverCard
				// flag set here, DownloadStandard must also be present.
				Assert.Equal(ExtendedOptions.DriverCard | ExtendedOptions.DownloadStandard, reader.Source.DeviceConfigurationGet<ExtendedOptions>(nameof(ExtendedOptions)));
			}
		}

		/// <summary>
		/// A firmware image in the layout Files/Firmware.cs reads: 0xAA at 8, "V2.11A" at 9, the
		/// checksum at 47, the product mask at 56, the code from 64.
		/// </summary>
		private static string FirmwareFile(string folder, string productMask)
		{
			byte[] image = new byte[70000];
			// A fixed seed makes the random code bytes, and so the checksum, the same on every
			// run.
			new Random(5).NextBytes(image);
			image[8] = 0xAA;
			Encoding.ASCII.GetBytes("V2.11A").CopyTo(image, 9);
			Encoding.ASCII.GetBytes(productMask).CopyTo(image, 56);
			// The checksum is a 16-bit sum: each of the eight mask bytes is XORed with its index
			// plus 0x55 and added, then every byte from 64 is added. For the mask byte '1' (0x31)
			// at index 0 this adds 0x55 ^ 0x31 = 0x64.
			int checksum = 0;
			for (int i = 0; i < 8; i++)
				checksum = (checksum + ((i + 0x55) ^ image[i + 56])) & 0xFFFF;
			for (int i = 64; i < image.Length; i++)
				checksum = (checksum + image[i]) & 0xFFFF;
			Encoding.ASCII.GetBytes(Numeric.Encrypt(checksum)).CopyTo(image, 47);
			string path = Path.Combine(folder, "digivu2.fw");
			File.WriteAllBytes(path, image);
			return path;
		}

		[Fact]
		public void FirmwareIsUpdatedAndTheDeviceComesBackWithTheSameSerial()
		{
			using (var digivu = new DigivuStandIn("--version 2.10A"))
			using (var reader = new Reader())
			{
				Usb.Plug(digivu.Port);
				Usb.Wait(reader.ReadComplete);
				Device device = reader.Source.CurrentDevice;
				// The mask fills exactly the eight bytes 56 to 63 that the checksum covers, and it
				// must allow an upgrade for this device's serial (asserted at 685).
				string path = FirmwareFile(Path.GetTempPath(), "19______");

				// SettingsForm's checks before it opens FirmwareProgress.
				var file = new DeviceFile(path);
				Assert.Equal(Types.Firmware, file.Type);
				Assert.True(file.Firmware.IsChecksumCorrect());
				Assert.True(file.Firmware.IsUpgradeAllowed(device.Identity.SerialNumber));
				Assert.True(device.FirmwareVersion.IsEditionEqual(file.Firmware.FirmwareVersion) && file.Firmware.FirmwareVersion > device.FirmwareVersion);
				Assert.True(device.FreeBlocks() >= 5);

				// FirmwareProgress: backup, upload, restore, wait for the same serial, delete.
				string serial = device.Identity.SerialNumber;
				var reconnected = new System.Threading.Tasks.TaskCompletionSource<Device>();
				// DeviceConnected fires for any device, so only a device with the same serial
				// completes the wait.
				DeviceConnectionEventHandler connected = (s, e) => { if (e.Device.Identity.SerialNumber == serial) reconnected.TrySetResult(e.Device); };
				// The handler is attached before Restore, so a reconnect that follows the restore
				// cannot be missed.
				DeviceManager.Devices.DeviceConnected += connected;
				try
				{
					device.Backup();
					ushort handle = device.UploadFile(path);
					device.Restore(handle);
					// The wait is 60 seconds because the device has to go away and come back after
					// the restore.
					device = Usb.Wait(reconnected, 60);
					device.DeleteFile(handle);
				}
				finally
				{
					// DeviceManager.Devices is shared across tests, so the handler is removed even
					// when a step throws.
					DeviceManager.Devices.DeviceConnected -= connected;
					File.Delete(path);
				}
				Assert.Equal("2.11A", device.FirmwareVersion.ToString());
			}
		}

		[Fact]
		public void LowFreeSpaceIsReported()
		{
			using (var digivu = new DigivuStandIn("--blocks 40", SdFile("a.ddd", VuFile)))
			using (var reader = new Reader())
			{
				Usb.Plug(digivu.Port);
				// ReadComplete must come first; the low free space report follows it, which is why
				// the loop below polls.
				Usb.Wait(reader.ReadComplete);
				// The reader tells of the free space after the read is complete.
				for (int i = 0; i < 50 && reader.LowFreeSpace.Count == 0; i++)
					System.Threading.Thread.Sleep(100);

				// 39 of 254 blocks free is 15 %.
				Assert.Equal(new ulong[] { 15 }, reader.LowFreeSpace);
			}
		}
	}
}
