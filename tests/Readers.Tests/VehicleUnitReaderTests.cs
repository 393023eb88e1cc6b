/*
 * Exercises the shared VehicleUnitReader against folders that appear under /media/<user>, as
 * mounted USB drives do. The constructor resets the singleton's settings and hooks its events.
 * Each test then starts the reader, presents a drive and blocks on mReadDone until a handler
 * signals that the read, or the low-space report, has been handled. The handlers record events in
 * mEvents and move the files read, so the tests can check the event order and compare the moved
 * files byte for byte. Dispose stops and unhooks the reader, unmounts any tmpfs and deletes the
 * drive and destination folders.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.GarnoVan;
using Valvatec.TestData;
using Xunit;

namespace Readers.Tests
{
	/// <summary>
	/// VU files read from a removable drive through VehicleUnitReader.Singleton, set up and
	/// handled as MainController does. The drive is a folder under /media/&lt;user&gt;/, where a
	/// desktop mounts USB drives.
	/// </summary>
	public class VehicleUnitReaderTests : IDisposable
	{
		private const string VUFolderName = "VU";
		private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);

		private readonly VehicleUnitReader mReader = VehicleUnitReader.Singleton;
		private readonly string mMediaRoot = Path.Combine("/media", Environment.UserName);
		private readonly string mDrive;
		private readonly string mDestination = Path.Combine(Path.GetTempPath(), "vu-" + Guid.NewGuid().ToString("N"));
		private readonly List<string> mEvents = new List<string>();
		private readonly ManualResetEvent mReadDone = new ManualResetEvent(false);
		private readonly ManualResetEvent mRemoved = new ManualResetEvent(false);
		/// <summary>
		/// When set, the low-free-space handler moves the files and ends the wait, and the
		/// read-complete handler no longer does.
		/// </summary>
		private string mBackupFolder;
		/// <summary>
		/// Stays outside the asserted 0 to 24 range unless DeviceLowFreeSpace is raised and
		/// overwrites it.
		/// </summary>
		private ulong mFreeSpace = ulong.MaxValue;
		private bool mMounted;

		public VehicleUnitReaderTests()
		{
			// Each test gets a fresh random drive name, so one test's drive is never taken for
			// another's.
			mDrive = Path.Combine(mMediaRoot, "VUDRIVE" + Guid.NewGuid().ToString("N").Substring(0, 6));
			Directory.CreateDirectory(mMediaRoot);
			// The settings' defaults, with a one-second watch.
			mReader.DriveLettersToExclude = "A".Split(';');
			mReader.VUFileExtensions = ".esm;.crd;.ddd".Split(';');
			// The reader is a singleton, so a destination set by an earlier test must be reset
			// here; the first test sets its own at the start.
			mReader.VUDataDestinationRootPath = string.Empty;
			mReader.DeviceWatcherWaitTime = 1;
			mReader.DeviceInserted += OnDeviceInserted;
			mReader.FileReadComplete += OnFileReadComplete;
			mReader.DeviceReadComplete += OnDeviceReadComplete;
			mReader.DeviceLowFreeSpace += OnDeviceLowFreeSpace;
			mReader.DeviceRemoved += OnDeviceRemoved;
		}

		[Fact]
		public void DriveWithTwoVUFilesIsReadAndItsFilesMovedToTheDestination()
		{
			mReader.VUDataDestinationRootPath = mDestination;
			Assert.True(mReader.StartSourceDevice());

			// The drive appears at once with its files, as a mounted drive does.
			string staging = Path.Combine("/media", ".staging-" + Guid.NewGuid().ToString("N"));
			WriteVUFiles(staging);
			File.WriteAllText(Path.Combine(staging, "notes.txt"), "not a VU file");
			Directory.Move(staging, mDrive);

			Assert.True(mReadDone.WaitOne(Timeout), "the drive was not read");
			// notes.txt has no listed extension, so only the two VU files are read. vehicle2.esm
			// lies in TACHO, so the read also covers subfolders.
			Assert.Equal(new[] { "inserted", "file", "file", "complete 2" }, mEvents.ToArray());
			Assert.Equal(TachoFileBuilder.VuDownload(false), File.ReadAllBytes(Path.Combine(mDestination, VUFolderName, "vehicle1.ddd")));
			Assert.Equal(TachoFileBuilder.VuDownload(true), File.ReadAllBytes(Path.Combine(mDestination, VUFolderName, "vehicle2.esm")));
			Assert.False(File.Exists(Path.Combine(mDrive, "vehicle1.ddd")));

			Directory.Delete(mDrive, true);
			Assert.True(mRemoved.WaitOne(Timeout), "the drive's removal was not reported");
		}

		[Fact]
		public void NearlyFullDriveRaisesLowFreeSpaceAndItsFilesGoToTheBackupFolder()
		{
			// A 1 MB drive, nine tenths full, present before the reader starts.
			Directory.CreateDirectory(mDrive);
			// Mounting needs root; Run fails the test on a nonzero exit code.
			Run("mount", "-t tmpfs -o size=1m tmpfs " + mDrive);
			mMounted = true;
			WriteVUFiles(mDrive);
			// About 124 KiB of the 1024 KiB are left before the VU files are counted, roughly 12
			// percent, which lies inside the asserted range.
			File.WriteAllBytes(Path.Combine(mDrive, "other.bin"), new byte[900 * 1024]);
			mBackupFolder = mDestination;

			Assert.True(mReader.StartSourceDevice());

			// Here only the low-space handler sets mReadDone, because mBackupFolder is set.
			Assert.True(mReadDone.WaitOne(Timeout), "no low free space was reported");
			Assert.InRange(mFreeSpace, 0UL, 24UL);
			Assert.True(File.Exists(Path.Combine(mDestination, VUFolderName, "vehicle1.ddd")));
			Assert.True(File.Exists(Path.Combine(mDestination, VUFolderName, "vehicle2.esm")));
			// Only VU files are moved; other.bin stays on the drive.
			Assert.True(File.Exists(Path.Combine(mDrive, "other.bin")));
		}

		private static void WriteVUFiles(string folder)
		{
			Directory.CreateDirectory(Path.Combine(folder, "TACHO"));
			File.WriteAllBytes(Path.Combine(folder, "vehicle1.ddd"), TachoFileBuilder.VuDownload(false));
			File.WriteAllBytes(Path.Combine(folder, "TACHO", "vehicle2.esm"), TachoFileBuilder.VuDownload(true));
		}

		private static void Run(string command, string arguments)
		{
			using (Process process = Process.Start(new ProcessStartInfo(command, arguments) { UseShellExecute = false }))
			{
				process.WaitForExit();
				Assert.Equal(0, process.ExitCode);
			}
		}

		private void OnDeviceInserted(object sender, EventArgs e)
		{
			mEvents.Add("inserted");
		}

		private void OnFileReadComplete(object sender, FileReadCompleteEventArgs e)
		{
			// MainController adds the download by its contents.
			mEvents.Add(DigitalFile.GetSmartcardOrVUFileTypeFromContents(e.File.Contents) == TachoFileType.VehicleUnit ? "file" : "other");
		}

		// As MainController: move the files read into the destination folder.
		private void OnDeviceReadComplete(object sender, DeviceReadCompleteEventArgs e)
		{
			mEvents.Add("complete " + e.FilesRead);
			// In the first test the files land under mDestination/VU, the root set at the start of
			// that test, without their TACHO subfolder.
			mReader.MoveFiles(VUFolderName);
			if (mBackupFolder == null)
			{
				mReadDone.Set();
			}
		}

		// As the download form when the user picks a backup folder.
		private void OnDeviceLowFreeSpace(object sender, ulong freeSpacePercent)
		{
			mFreeSpace = freeSpacePercent;
			if (mBackupFolder != null)
			{
				mReader.MoveFiles(VUFolderName, mBackupFolder);
				mReadDone.Set();
			}
		}

		private void OnDeviceRemoved(object sender, EventArgs e)
		{
			mRemoved.Set();
		}

		public void Dispose()
		{
			// Stopping and unhooking first keeps the singleton from raising events into this
			// instance while its folders are removed.
			mReader.StopSourceDevice();
			mReader.DeviceInserted -= OnDeviceInserted;
			mReader.FileReadComplete -= OnFileReadComplete;
			mReader.DeviceReadComplete -= OnDeviceReadComplete;
			mReader.DeviceLowFreeSpace -= OnDeviceLowFreeSpace;
			mReader.DeviceRemoved -= OnDeviceRemoved;
			if (mMounted)
			{
				// The tmpfs must be unmounted before its mount point can be deleted below.
				Run("umount", mDrive);
			}
			foreach (string folder in new[] { mDrive, mDestination })
			{
				if (Directory.Exists(folder))
				{
					Directory.Delete(folder, true);
				}
			}
		}
	}
}
