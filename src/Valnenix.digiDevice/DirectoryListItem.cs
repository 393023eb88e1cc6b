using System;
using System.Collections;
using System.Collections.Generic;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A file in the device's directory.
	/// </summary>
	public class DirectoryListItem
	{
		/// <summary>
		/// An entry of the original file system: the file type in the low nibble of the type and
		/// status byte, its status flags in the high nibble.
		/// </summary>
		internal DirectoryListItem(ushort fileID, byte typeAndStatus, int length, TimeReal timestamp, byte[] info)
			: this(fileID, (Files.Types)(typeAndStatus & 0x0F), (Files.Status)(typeAndStatus & 0xF0), length, timestamp)
		{
		}

		/// <summary>
		/// An entry of the SD file system, whose only status is the archived bit.
		/// </summary>
		internal DirectoryListItem(ushort fileID, Bit archived, byte type, int length, TimeReal timestamp, byte[] data)
			: this(fileID, (Files.Types)type, archived ? Files.Status.Archived : 0, length, timestamp)
		{
		}

		private DirectoryListItem(ushort fileID, Files.Types type, Files.Status status, int length, TimeReal timestamp)
		{
			FileID = fileID;
			Type = type;
			Status = status;
			Length = length;
			Timestamp = timestamp;
		}

		public ushort FileID { get; private set; }
		public Files.Types Type { get; private set; }
		public Files.Status Status { get; private set; }
		public int Length { get; private set; }
		public TimeReal Timestamp { get; private set; }

		/// <summary>
		/// When the file was downloaded to the device (UTC); null when the device gives no time.
		/// </summary>
		public DateTime? DownloadDate
		{
			get { return Timestamp == TimeReal.MinValue ? (DateTime?)null : (DateTime)Timestamp; }
		}
	}

	/// <summary>
	/// The device's directory as it was when listed.
	/// </summary>
	public class DirectoryListItems : IEnumerable<DirectoryListItem>
	{
		private readonly List<DirectoryListItem> items;
		private readonly int requiresArchiving;

		internal DirectoryListItems(DirectoryListItemsRefresh refresh)
		{
			items = refresh(out requiresArchiving);
		}

		public int Count
		{
			get { return items.Count; }
		}

		/// <summary>
		/// Whether files that must be archived (tachograph data not yet archived) are present.
		/// </summary>
		public bool IsArchiveRequired
		{
			get { return requiresArchiving > 0; }
		}

		public IEnumerator<DirectoryListItem> GetEnumerator()
		{
			return items.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	public class DownloadLogItem
	{
		internal DownloadLogItem(byte status, int length, TimeReal timestamp, byte[] data)
		{
			Status = (DownloadLogStatus)status;
			Length = length;
			Timestamp = timestamp;
		}

		public DownloadLogStatus Status { get; private set; }
		public int Length { get; private set; }
		public TimeReal Timestamp { get; private set; }
	}

	public class DownloadLogItems : List<DownloadLogItem>
	{
		private readonly DownloadLogItemsClear clear;

		internal DownloadLogItems(DownloadLogItemsClear clear)
		{
			this.clear = clear;
		}

		/// <summary>
		/// Clears the log on the device.
		/// </summary>
		public new void Clear()
		{
			clear();
			base.Clear();
		}
	}

	public class LastDownloadItem
	{
		internal LastDownloadItem(ushort id, string registration, TimeReal lastDownload)
		{
			ID = id;
			Registration = registration;
			LastDownload = lastDownload;
		}

		public ushort ID { get; private set; }
		public string Registration { get; private set; }
		public TimeReal LastDownload { get; private set; }
	}

	public class LastDownloadItems : List<LastDownloadItem>
	{
		private readonly LastDownloadItemsAdd add;
		private readonly LastDownloadItemsClear clear;

		internal LastDownloadItems(LastDownloadItemsAdd add, LastDownloadItemsClear clear)
		{
			this.add = add;
			this.clear = clear;
		}

		/// <summary>
		/// Adds a vehicle's last download to the device.
		/// </summary>
		public void Add(string registration, TimeReal lastDownload)
		{
			add(registration, lastDownload);
		}

		/// <summary>
		/// Clears the last downloads on the device.
		/// </summary>
		public new void Clear()
		{
			clear();
			base.Clear();
		}
	}
}
