using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// Reads vehicle unit files from removable drives. The drives are polled every
	/// DeviceWatcherWaitTime seconds; a drive that appears is read (every file with one of the
	/// VUFileExtensions, in all its folders) and one that goes raises DeviceRemoved. Under Linux
	/// a removable drive is a folder that the desktop mounts under /media/&lt;user&gt;/ or
	/// /run/media/&lt;user&gt;/, and its folder name stands for the drive letter.
	/// </summary>
	public class VehicleUnitReader : SourceDevice, IDisposable
	{
		public static readonly VehicleUnitReader Singleton = new VehicleUnitReader();

		// A drive with less free space than this percentage raises DeviceLowFreeSpace after a read.
		private const ulong LOW_FREE_SPACE_PERCENT = 25;

		private string[] mDriveLettersToExclude = new string[0];
		private string mVUDataDestinationRootPath = string.Empty;
		private string[] mVUFileExtensions = new string[0];
		private int mDeviceWatcherWaitTime = 10;
		private string mLogicalDriveLetter;
		private ArrayList mAllFilesReadPaths = new ArrayList();

		private readonly List<string> mDrivesPresent = new List<string>();
		private readonly object mCheckLock = new object();
		private Timer mWatcher;

		public event DeviceLowFreeSpaceEventHandler DeviceLowFreeSpace;

		private VehicleUnitReader()
			: base()
		{
		}

		#region Public Methods

		// Starts watching the drives; drives already present are read on the first check.
		public override bool StartSourceDevice()
		{
			if (!mStarted)
			{
				mStarted = true;
				lock (mCheckLock)
				{
					mDrivesPresent.Clear();
				}
				mWatcher = new Timer(WatcherTick, null, 0, Math.Max(1, mDeviceWatcherWaitTime) * 1000);
				OnDeviceStarted(null);
			}
			return mStarted;
		}

		public override void StopSourceDevice()
		{
			if (mStarted)
			{
				mStarted = false;
				mWatcher.Dispose();
				mWatcher = null;
				OnDeviceStopped(null);
			}
		}

		/// <summary>
		/// Checks the drives now and reads every one present again.
		/// </summary>
		public void CheckRemovableDevices()
		{
			if (!mStarted)
			{
				return;
			}
			lock (mCheckLock)
			{
				mDrivesPresent.Clear();
				CheckDrives();
			}
		}

		/// <summary>
		/// Moves the files read last into the folder pFolderName under VUDataDestinationRootPath.
		/// </summary>
		public void MoveFiles(string pFolderName)
		{
			MoveFiles(pFolderName, mVUDataDestinationRootPath);
		}

		/// <summary>
		/// Moves the files read last into the folder pFolderName under pDestinationRootPath. With no
		/// destination root the files stay where they are.
		/// </summary>
		public void MoveFiles(string pFolderName, string pDestinationRootPath)
		{
			if (string.IsNullOrEmpty(pDestinationRootPath) || mAllFilesReadPaths == null)
			{
				return;
			}
			string destination = Path.Combine(pDestinationRootPath, pFolderName);
			Directory.CreateDirectory(destination);
			foreach (string path in mAllFilesReadPaths)
			{
				if (File.Exists(path))
				{
					string target = Path.Combine(destination, Path.GetFileName(path));
					if (File.Exists(target))
					{
						File.Delete(target);
					}
					File.Move(path, target);
				}
			}
		}

		// Files are only read when a drive arrives.
		public override DigitalFile Read()
		{
			return null;
		}

		public override DigitalFile ReadNoActivity()
		{
			return null;
		}

		public override bool ReadFile(ElementaryFile pAppFile)
		{
			return false;
		}

		public string[] DriveLettersToExclude
		{
			get { return mDriveLettersToExclude; }
			set { mDriveLettersToExclude = value ?? new string[0]; }
		}

		public string VUDataDestinationRootPath
		{
			get { return mVUDataDestinationRootPath; }
			set { mVUDataDestinationRootPath = value; }
		}

		public string[] VUFileExtensions
		{
			get { return mVUFileExtensions; }
			set { mVUFileExtensions = value ?? new string[0]; }
		}

		// Seconds between two checks of the drives.
		public int DeviceWatcherWaitTime
		{
			get { return mDeviceWatcherWaitTime; }
			set { mDeviceWatcherWaitTime = value; }
		}

		public string LogicalDriveLetter
		{
			get { return mLogicalDriveLetter; }
			set { mLogicalDriveLetter = value; }
		}

		public ArrayList AllFilesReadPaths
		{
			get { return mAllFilesReadPaths; }
			set { mAllFilesReadPaths = value; }
		}

		public override void Dispose()
		{
			StopSourceDevice();
			base.Dispose();
		}

		#endregion

		#region Private Methods

		private void WatcherTick(object state)
		{
			// A check still reading a drive makes the next tick skip.
			if (Monitor.TryEnter(mCheckLock))
			{
				try
				{
					if (mStarted)
					{
						CheckDrives();
					}
				}
				finally
				{
					Monitor.Exit(mCheckLock);
				}
			}
		}

		private void CheckDrives()
		{
			try
			{
				List<string> drives = GetRemovableDrives();
				foreach (string drive in mDrivesPresent.ToArray())
				{
					if (!drives.Contains(drive))
					{
						mDrivesPresent.Remove(drive);
						OnDeviceRemoved(null);
					}
				}
				foreach (string drive in drives)
				{
					if (!mDrivesPresent.Contains(drive))
					{
						mDrivesPresent.Add(drive);
						ReadDrive(drive);
					}
				}
			}
			catch (Exception ex)
			{
				OnDeviceException(new SourceDeviceExceptionEventArgs(ex));
			}
		}

		private List<string> GetRemovableDrives()
		{
			List<string> drives = new List<string>();
			if (Environment.OSVersion.Platform == PlatformID.Unix)
			{
				foreach (string root in new string[] { "/media/" + Environment.UserName, "/run/media/" + Environment.UserName })
				{
					if (Directory.Exists(root))
					{
						foreach (string folder in Directory.GetDirectories(root))
						{
							if (!IsExcluded(Path.GetFileName(folder)))
							{
								drives.Add(folder);
							}
						}
					}
				}
			}
			else
			{
				foreach (DriveInfo drive in DriveInfo.GetDrives())
				{
					if (drive.DriveType == DriveType.Removable && drive.IsReady && !IsExcluded(drive.Name.Substring(0, 1)))
					{
						drives.Add(drive.RootDirectory.FullName);
					}
				}
			}
			return drives;
		}

		private bool IsExcluded(string pDriveLetter)
		{
			return Array.Exists(mDriveLettersToExclude, x => string.Equals(x.Trim(), pDriveLetter, StringComparison.OrdinalIgnoreCase));
		}

		private void ReadDrive(string pDrive)
		{
			OnDeviceInserted(null);

			List<string> files = new List<string>();
			foreach (string path in Directory.GetFiles(pDrive, "*", SearchOption.AllDirectories))
			{
				if (Array.Exists(mVUFileExtensions, x => string.Equals(x.Trim(), Path.GetExtension(path), StringComparison.OrdinalIgnoreCase)))
				{
					files.Add(path);
				}
			}

			ArrayList filesRead = new ArrayList();
			foreach (string path in files)
			{
				OnFileReadProgress(new FileReadProgressEventArgs(null, FileReadState.ReadStart, 0));
				MasterFile file = new MasterFile();
				file.Contents = File.ReadAllBytes(path);
				MasterFile = file;
				filesRead.Add(path);
				OnFileReadProgress(new FileReadProgressEventArgs(null, FileReadState.ReadInProgress, filesRead.Count * 100 / files.Count));
				OnFileReadProgress(new FileReadProgressEventArgs(null, FileReadState.ReadFinish, 100));
				OnFileReadComplete(new FileReadCompleteEventArgs(file, Path.GetFileName(path)));
			}

			mLogicalDriveLetter = pDrive;
			mAllFilesReadPaths = filesRead;
			OnDeviceReadComplete(new DeviceReadCompleteEventArgs(filesRead.Count));

			ulong freeSpace = GetFreeSpacePercent(pDrive);
			if (freeSpace < LOW_FREE_SPACE_PERCENT)
			{
				DeviceLowFreeSpace?.Invoke(this, freeSpace);
			}
		}

		// The free space of the file system holding the drive, in percent of its size. Mono's
		// DriveInfo knows only the root file system, so Linux asks statvfs (LP64 struct statvfs:
		// f_bsize, f_frsize, f_blocks, f_bfree, f_bavail, ... as unsigned longs).
		private static ulong GetFreeSpacePercent(string pDrive)
		{
			if (Environment.OSVersion.Platform == PlatformID.Unix)
			{
				long[] fileSystem = new long[16];
				if (statvfs(pDrive, fileSystem) != 0 || fileSystem[2] == 0)
				{
					return 100;
				}
				return (ulong)(fileSystem[4] * 100 / fileSystem[2]);
			}
			DriveInfo drive = new DriveInfo(pDrive);
			return (ulong)(drive.AvailableFreeSpace * 100 / drive.TotalSize);
		}

		[DllImport("libc")]
		private static extern int statvfs(string path, long[] buf);

		#endregion
	}
}
