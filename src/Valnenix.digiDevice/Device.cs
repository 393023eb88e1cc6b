/*
 * Drives one connected tachograph download device over a ConnectionBase, turning each operation
 * into protocol commands sent with connection.ExecuteCommand and parsing the byte replies. Most
 * getters read a device section once, keep it in a private field and reuse it until a setter, a
 * clear delegate or FileStatus resets that field to null. File operations first resolve
 * FileSystem, which probes the device once and then picks the Original (byte ids, 256-byte pages
 * in blocks) or SD (ushort ids, 512-byte chunks) command family. Configuration writes all go
 * through ConfigWrite, which may perform a one-time Hello/Authenticate exchange before the first
 * write. Connection events are re-raised from this object so callers need only subscribe here.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using ObveRix.Cryptography;
using Valnenix.System;
using Valnenix.digiDevice.Files;
using ObveRix.Utilities;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// Representation of a digital tachograph device.
	/// </summary>
	public class Device
	{
		/// <summary>
		/// Starts true and is cleared for the rest of this object's life as soon as a Hello request
		/// throws; while true, every configuration write carries sessionId.
		/// </summary>
		bool isLockedDevice = true;

        /// <summary>
        /// Set once an Authenticate command has gone through, so the Hello exchange runs at most
        /// once per Device; sessionId holds the value derived from the Hello reply and is reused by
        /// all later locked writes.
        /// </summary>
        private bool isUnlocked = false;
		private int sessionId = 0;

		#region Fields
		/// <summary>
		/// Apart from connection and fileSystem, these fields are caches: null means the data has
		/// not been read yet, and the matching property fetches it on next access.
		/// </summary>
		ConnectionBase connection = null;
		DeviceIdentity identity = null;
		FirmwareVersion version = null;
		FirmwareVersion languagesVersion = null;
		DirectoryListItems directoryList = null;
		List<DirectoryListItem> unarchivedFiles = null;
		DownloadLogItems downloadLog = null;
		LastDownloadItems lastDownloads = null;
		/// <summary>
		/// Unknown means not yet probed; the FileSystem property replaces it on first access and it
		/// does not change afterwards.
		/// </summary>
		FileSystem fileSystem = FileSystem.Unknown;
		DeviceConfiguration deviceConfiguration = null;
		WiFiAccessPoints wifiAccessPoints = null;
		WiFiAccessPoint wifiAccessPoint = null;
		LANConnection lanConnection = null;
		MobileNetwork mobileNetwork = null;
		MobileNetworks mobileNetworks = null;
		ProxyServer proxyServer = null;
		ServerConfiguration serverConfiguration = null;
		ServerConfiguration fileForwardingServer = null;
		WiFiConnection wifiConnection = null;
		WiFiConnections wifiConnections = null;
		FileForwarding fileForwarding = null;
		VUDownloadOptions vuDownloadOptions = null;
		#endregion

		#region Events
		/// <summary>
		/// Raised when the connection reports a low battery; only code inside the assembly can
		/// subscribe.
		/// </summary>
		internal event EventHandler BatteryLow;
		private void OnBatteryLow()
		{
			// Copying the delegate to a local first means a subscriber removed between the null
			// check and the call cannot cause a null invocation; the other raisers below use the
			// same pattern.
			EventHandler handler = BatteryLow;
			if (handler != null)
				handler(this, new EventArgs());
		}

		public event FileProgressEventHandler Progress;
		protected virtual void OnProgress(FileProgressEventArgs e)
		{
			FileProgressEventHandler handler = Progress;
			if (handler != null)
				handler(this, e);
		}

		public event DataEventHandler DataReceived;
		protected virtual void OnDataReceived(DataEventArgs e)
		{
			DataEventHandler handler = DataReceived;
			if (handler != null)
				handler(this, e);
		}

		public event DataEventHandler DataSent;
		protected virtual void OnDataSent(DataEventArgs e)
		{
			DataEventHandler handler = DataSent;
			if (handler != null)
				handler(this, e);
		}
		#endregion

		#region Constructors
		/// <summary>
		/// Subscribes to the connection's three events so they are forwarded from this object;
		/// Close must undo these subscriptions or the connection keeps this Device reachable.
		/// </summary>
		internal Device(ConnectionBase connection)
		{
			this.connection = connection;
			connection.BatteryLow += new EventHandler(connection_BatteryLow);
			connection.DataReceived += new DataEventHandler(connection_DataReceived);
			connection.DataSent += new DataEventHandler(connection_DataSent);
		}

		/// <summary>
		/// The finalizer only detaches from the connection's events; it sends nothing to the
		/// device.
		/// </summary>
		~Device()
		{
			Close();
		}
		#endregion

		#region Methods
		/// <summary>
		/// Unsubscribes the same handler methods that the constructor attached and drops the
		/// connection reference; after this, every member that touches connection fails, so nothing
		/// else should be called on the Device. A second call does nothing because connection is
		/// already null.
		/// </summary>
		internal void Close()
		{
			if (connection != null)
			{
				connection.BatteryLow -= new EventHandler(connection_BatteryLow);
				connection.DataReceived -= new DataEventHandler(connection_DataReceived);
				connection.DataSent -= new DataEventHandler(connection_DataSent);
				connection = null;
			}
		}
		#endregion

		#region Event handlers
		private void connection_BatteryLow(object sender, EventArgs e)
		{
			OnBatteryLow();
		}

		private void connection_DataReceived(object sender, DataEventArgs e)
		{
			OnDataReceived(e);
		}

		private void connection_DataSent(object sender, DataEventArgs e)
		{
			OnDataSent(e);
		}
		#endregion

		#region Connection properties
		/// <summary>
		/// Gets how the device is connected.
		/// </summary>
		public ConnectionType ConnectionType
		{
			get
			{
				// Only an HIDConnection is reported as USB HID; any other ConnectionBase subclass
				// is reported as a USB serial port.
				if (connection is HIDConnection)
					return ConnectionType.USBHid;
				else
					return ConnectionType.USBSerialPort;
			}
		}

		public string ConnectionPath
		{
			get
			{
				return connection.ConnectionPath;
			}
		}

		/// <summary>
		/// Gets the UTC time of the last communication with the device.
		/// </summary>
		public DateTime LastCommandTime
		{
			get
			{
				return connection.LastCommandTime;
			}
		}
		#endregion

		#region Identity properties and methods
		/// <summary>
		/// Gets the identity of the connected device.
		/// </summary>
		public DeviceIdentity Identity
		{
			get
			{
				// The DeviceIdentity is built once and given a refresh delegate, so it can re-read
				// the identity section itself without going through this property again.
				if (identity == null)
				{
					identity = new DeviceIdentity(new DeviceIdentityRefresh(
						delegate
						{
							// Device identification
							return connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceIdentity));
						}));
				}
				return identity;
			}
            // Assignments are accepted and discarded; the cached identity is kept.
            set
            {
            }
		}

		/// <summary>
		/// Gets the version of the firmware currently present on the connected device.
		/// </summary>
		public FirmwareVersion FirmwareVersion
		{
			get
			{
				// The firmware version is queried on the first access only; IsFeatureSupported
				// relies on this cache, since many feature checks compare against it.
				if (version == null)
				{
					// Firmware identification
					byte[] response = connection.ExecuteCommand(Protocol.FirmwareVersion());
					version = new FirmwareVersion(response);
				}
				return version;
			}
		}

		/// <summary>
		/// Gets the version of the language file currently present on the connected device.
		/// </summary>
        public FirmwareVersion LanguagesVersion
		{
			get
			{
				if (languagesVersion == null)
				{
					// Depends on Identity, so the first call may send the identity read before the
					// languages request.
					switch (this.Identity.DeviceType)
					{
						case DeviceTypes.Unsupported:
						case DeviceTypes.digifobpro:
						case DeviceTypes.digipostpro:
						case DeviceTypes.iTrack:
							// Returns null without caching, so for these types every access
							// repeats the switch (Identity itself is cached, so no further device
							// traffic results).
							return null; // Not supported
						case DeviceTypes.digifob:
							byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.LanguagesVersion));
							languagesVersion = new FirmwareVersion(response);
							break;
						default:
							// Other device types get a 0.0 version object instead of a device
							// query, and that object is cached.
							languagesVersion = new FirmwareVersion(0, 0);
							break;
					}
				}
				return languagesVersion;
			}
		}
		#endregion

		#region Languages
		/// <summary>
		/// Gets a list of languages stored on the device.
		/// </summary>
		public Languages Languages
		{
			get
			{
				// Requests language names by index from 0 up to 31 and stops at the first empty
				// name, so at most 32 languages are read; the list is built fresh on every access
				// and sorted before it is returned.
				byte index = 0;
				Languages list = new Languages();
				while (index < 32)
				{
					byte[] response = connection.ExecuteCommand(Protocol.Languages(index));
					string name = ByteArray.ToString(response, 0, response.Length);
					if (string.IsNullOrEmpty(name)) break;
					list.Add(new Language(index, name));
					index++;
				}
				list.Sort();
				return list;
			}
		}
		#endregion

		#region Device commands
		public void Message(byte x1, byte y1, byte x2, byte y2, string text)
		{
			connection.ExecuteCommand(Protocol.Message(x1, y1, x2, y2, text));
		}

		public void ShowPopup(int codepage, string text)
		{
			connection.ExecuteCommand(Protocol.ShowPopup(codepage, text));
		}

		/// <summary>
		/// Each get sends a fresh date request and parses a TimeReal from the start of the reply;
		/// each set sends the new date. Nothing is cached.
		/// </summary>
		public TimeReal UTCDate
		{
			get
			{
				return ByteArray.ToTimeReal(connection.ExecuteCommand(Protocol.UTCDate()), 0);
			}
			set
			{
				connection.ExecuteCommand(Protocol.UTCDate(value));
			}
		}

		public void Backup()
		{
			// The longer request timeout covers the backup command and is put back to the
			// connection default right after; if the command throws, the longer timeout stays in
			// place.
			connection.RequestTimeout = 10;
			connection.ExecuteCommand(Protocol.Backup());
			connection.RequestTimeout = connection.DefaultRequestTimeout;
		}

		/// <summary>
		/// On the Original file system fileID is narrowed to a byte and checked on the device
		/// before restoring; on SD the restore command carries no id and fileID is not used.
		/// </summary>
		public void Restore(ushort fileID)
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					byte[] fileInfo = connection.ExecuteCommand(Protocol.OriginalFileInfo((byte)fileID));
					byte fileStatus = fileInfo[0];
					// A file is restored only when the low nibble of its status byte gives an
					// upgrade firmware. Any other value is rejected as an unrecognised firmware file.
					if ((Files.Types)(fileStatus & 0x0f) == Files.Types.UpgradeFirmware)
					{
						// Restoring gets a 5-unit timeout, while the SD branch below uses 10; both
						// return to the default afterwards.
						connection.RequestTimeout = 5;
						connection.ExecuteCommand(Protocol.Restore((byte)fileID));
						connection.RequestTimeout = connection.DefaultRequestTimeout;
					}
					else
						throw new FirmwareFileException(Properties.Resources.FirmwareFileNotRecognised);
					break;
				case FileSystem.SD:
					connection.RequestTimeout = 10;
					connection.ExecuteCommand(Protocol.Restore());
					connection.RequestTimeout = connection.DefaultRequestTimeout;
					break;
				default:
					throw new FileSystemUnknownException();
			}
		}

		/// <summary>
		/// BeginConfiguration and EndConfiguration are sent around the Original-file-system upload
		/// in UploadFile, with their errors ignored there.
		/// </summary>
		public void BeginConfiguration()
		{
			connection.ExecuteCommand(Protocol.BeginConfiguration());
		}

		public void EndConfiguration()
		{
			connection.ExecuteCommand(Protocol.EndConfiguration());
		}

		/// <summary>
		/// After the reboot command the local connection is disconnected as well, so this Device
		/// cannot be used again without a new connection.
		/// </summary>
		public void Reboot()
		{
			connection.ExecuteCommand(Protocol.Reboot());
			connection.Disconnect();
		}
		#endregion

		#region File system methods
		/// <summary>
		/// Both file systems reply with the free block count as a 16-bit value at offset 0;
		/// UploadFile compares that count against the number of BlockSize blocks a file needs.
		/// </summary>
		public int FreeBlocks()
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					{
						byte[] response = connection.ExecuteCommand(Protocol.OriginalFreeBlocks());
						return ByteArray.ToInt16(response, 0);
					}
				case FileSystem.SD:
					{
						byte[] response = connection.ExecuteCommand(Protocol.SDFreeBlocks());
						return ByteArray.ToInt16(response, 0);
					}
				default:
					throw new FileSystemUnknownException();
			}
		}

		/// <summary>
		/// Gets the list of files on the device.
		/// </summary>
		public DirectoryListItems DirectoryList
		{
			get
			{
				// The list object is created once with a refresh delegate for the detected file
				// system; FileStatus clears the field so the next access creates a new list.
				if (directoryList == null)
				{
					switch (this.FileSystem)
					{
						case FileSystem.Original:
							directoryList = new DirectoryListItems(new DirectoryListItemsRefresh(original_DirectoryList));
							break;
						case FileSystem.SD:
							directoryList = new DirectoryListItems(new DirectoryListItemsRefresh(sd_DirectoryList));
							break;
						default:
							throw new FileSystemUnknownException();
					}
				}
				return directoryList;
			}
		}

		/// <summary>
		/// Gets the list of unarchived files on the device.
		/// </summary>
		public List<DirectoryListItem> UnarchivedFiles()
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					throw new NotImplementedException();
				case FileSystem.SD:
					if (unarchivedFiles == null)
					{
						unarchivedFiles = new List<DirectoryListItem>();
						for (ushort id = 0; id < 4096; id++)
						{
							byte[] response = connection.ExecuteCommand(Protocol.SDUnarchivedFiles(id));
							if (response.Length == 0) break;

							// Reply layout: id as UInt16 at 0, status at 2, type at 3, length as
							// UInt24 at 4, TimeReal at 7 and 120 bytes of data from 11, the same
							// layout sd_DirectoryList parses.
							DirectoryListItem item = new DirectoryListItem(
								ByteArray.ToUInt16(response, 0),
								(Bit)response[2],
								response[3],
								ByteArray.ToUInt24(response, 4),
								ByteArray.ToTimeReal(response, 7),
								ByteArray.Subbyte(response, 11, 120));
							unarchivedFiles.Add(item);
						}
					}
					return unarchivedFiles;
				default:
					throw new FileSystemUnknownException();
			}
		}

		public bool IsArchiveRequired
		{
			get
			{
				// The Original file system takes the count from the directory list's unarchived
				// driver card, workshop card and VU entries; the SD file system instead counts the
				// device's own list of unarchived files.
				switch (this.FileSystem)
				{
					case FileSystem.Original:
						return DirectoryList.IsArchiveRequired;
					case FileSystem.SD:
						return UnarchivedFiles().Count != 0;
					default:
						throw new FileSystemUnknownException();
				}
			}
		}

		public DownloadLogItems DownloadLog
		{
			get
			{
				if (downloadLog == null)
				{
					// The clear delegate tells the device to clear its log and drops this cache,
					// so the next access reads the log again.
					downloadLog = new DownloadLogItems(
						new DownloadLogItemsClear(delegate
						{
							connection.ExecuteCommand(Protocol.DownloadLogClear());
							downloadLog = null;
						}));
					// Log directory pages are requested at ids stepped by 8, and each non-empty
					// reply is cut into 32-byte records: one byte at 0, a UInt24 at 1, a TimeReal
					// at 4 and 24 bytes from 8.
					ushort id = 0;
					while (true)
					{
						int offset = 0;
						byte[] response;
						switch (this.FileSystem)
						{
							case FileSystem.Original:
								response = connection.ExecuteCommand(Protocol.OriginalDownloadLogDirectory((byte)id));
								break;
							case FileSystem.SD:
								response = connection.ExecuteCommand(Protocol.SDDownloadLogDirectory(id));
								break;
							default:
								throw new FileSystemUnknownException();
						}
						// An empty reply ends the scan early, before any of the id limits below
						// are reached.
						if (response.Length == 0) break;
						while (offset < response.Length)
						{
							byte[] item = ByteArray.Subbyte(response, offset, 32);
							downloadLog.Add(new DownloadLogItem(
								item[0],
								ByteArray.ToUInt24(item, 1),
								ByteArray.ToTimeReal(item, 4),
								ByteArray.Subbyte(item, 8, 24)));
							offset += 32;
						}
						// On the Original file system the loop stops when id reaches 256, after
						// the pages 0, 8, up to 248 (32 requests). On SD the ushort id wraps from
						// 65528 + 8 to 0, which ends the loop after 8192 requests at most.
						id += 8;
						if (this.FileSystem == FileSystem.Original && id == 256)
							break;
						else if (this.FileSystem == FileSystem.SD && id == 0)
							break;
					}
				}
				return downloadLog;
			}
		}

		/// <summary>
		/// Gets the last downloads made from the device.
		/// </summary>
		public LastDownloadItems LastDownloads
		{
			get
			{
				if (lastDownloads == null)
				{
					// The add delegate only sends the new entry to the device and does not update
					// this list; the clear delegate clears on the device and drops the cache so
					// the next read is fresh.
					lastDownloads = new LastDownloadItems(
						new LastDownloadItemsAdd(
						delegate(string registration, TimeReal lastDownload)
						{
							connection.ExecuteCommand(Protocol.LastDownloadsAdd(registration, lastDownload));
						}),
						new LastDownloadItemsClear(
						delegate
						{
							connection.ExecuteCommand(Protocol.LastDownloadsClear());
							lastDownloads = null;
						}));

					// The device first reports how many entries it holds; each entry is then read
					// by index.
					byte[] response = connection.ExecuteCommand(Protocol.LastDownloadsCount());
					int count = ByteArray.ToUInt16(response, 0);
					for (ushort id = 0; id < count; id++)
					{
						response = connection.ExecuteCommand(Protocol.LastDownloadsRead(id));
						global::System.Text.Encoding encoding = global::System.Text.Encoding.GetEncoding("iso-8859-1");
						// Each record has a 14-byte registration decoded as ISO-8859-1 and cut at
						// its first NUL, followed by a TimeReal at offset 14.
						lastDownloads.Add(new LastDownloadItem(
							id,
							TrimFromNullChar(encoding.GetString(ByteArray.Subbyte(response, 0, 14))),
							ByteArray.ToTimeReal(response, 14)));
					}
				}
				return lastDownloads;
			}
		}

		/// <summary>
		/// Determines the type of file system on the device.
		/// </summary>
		public FileSystem FileSystem
		{
			get
			{
				// Detection tries the SD free-block command: if it succeeds the device is SD, and
				// if it throws for any reason the device is taken to be Original. Because either
				// branch sets the field, this getter returns SD or Original from then on and
				// probes only once.
				if (fileSystem == FileSystem.Unknown)
				{
					try
					{
						connection.ExecuteCommand(Protocol.SDFreeBlocks());
						fileSystem = FileSystem.SD;
					}
					catch
					{						
						fileSystem = FileSystem.Original;
					}
				}
				return fileSystem;
			}
		}
		#endregion
		
		#region Download Files
		/// <summary>
		/// Reads a whole file into memory, raising Progress as it goes; the reply data past
		/// file.Length is trimmed off in the final chunk.
		/// </summary>
		public byte[] DownloadFile(DirectoryListItem file)
		{
			int totalSeconds = 0;
			byte[] value;
			ByteArray output = new ByteArray(0);
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					{
						// Progress on this path counts 256-byte pages: a 600-byte file gives (599
						// / 256) + 1 = 3 pages.
						int totalBytes = (file.Length - 1) / 256 + 1;
						OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, 0));
						// The reply is the list of device block numbers that hold the file; each
						// block contributes 256 pages, addressed by block number and page index.
						value = connection.ExecuteCommand(Protocol.OriginalFileBlocks((byte)file.FileID));
						int length = value.Length;
						byte[] blocks = new byte[length];
						Array.Copy(value, blocks, length);
						int j = 0;
						byte index = 0;
						while (true)
						{
							value = connection.ExecuteCommand(Protocol.OriginalFileRead(blocks[j], index));
							// Appends at most the bytes still missing, so for a 600-byte file the
							// third page adds only 88 bytes.
							output.Append(value, Math.Min(256, file.Length - output.Length));
							// After page 255 the page index wraps to 0 and the next block in the
							// list is used; the progress value index + j * 256 is the number of
							// pages read so far.
							if (index == Byte.MaxValue)
							{
								index = 0;
								j++;
							}
							else
								index++;
							OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, index + (j * 256)));
							if (output.Length >= file.Length)
								break;
						}
						return output.ToBytes();
					}
				case FileSystem.SD:
					ushort i = 0;
					while (true)
					{
						// SD files are read in 512-byte chunks numbered from 0, with Progress
						// reported in bytes rather than pages.
						value = connection.ExecuteCommand(Protocol.SDFileRead(file.FileID, i));
						output.Append(value, Math.Min(512, file.Length - output.Length));
						i++;
						OnProgress(new FileProgressEventArgs(totalSeconds, file.Length, output.Length));
						if (output.Length >= file.Length)
							break;
					}
					return output.ToBytes();
				default:
					throw new FileSystemUnknownException();
			}
		}

		public byte[] DownloadAnalysis(DirectoryListItem file)
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					// The first page read sits at AnalysisFilePageOffset, and its byte 3 gives the
					// analysis size in 128-byte units minus one: a value of 3 gives (3 + 1) * 128
					// = 512 bytes, which is (511 / 256) + 1 = 2 pages of progress.
					byte[] value = connection.ExecuteCommand(Protocol.OriginalFileRead((byte)file.FileID, Protocol.Memory.AnalysisFilePageOffset));
					int total = (value[3] + 1) * 128;
					int totalSeconds = 0;
					int totalBytes = (total - 1) / 256 + 1;
					OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, 0));
					ByteArray output = new ByteArray(0);
					int n = Protocol.Memory.AnalysisFilePageOffset;
					while (true)
					{
						// The page already in value is appended before the loop tests for
						// completion, so the page read in the header step is not requested twice.
						output.Append(value, Math.Min(256, total - output.Length));
						n++;
						OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, n - Protocol.Memory.AnalysisFilePageOffset));
						if (output.Length >= total)
							break;
						// The next page is only requested when more bytes are still needed; n is
						// narrowed to a byte for the command.
						value = connection.ExecuteCommand(Protocol.OriginalFileRead((byte)file.FileID, (byte)n));
					}
					return output.ToBytes();
				case FileSystem.SD:
					throw new NotImplementedException();
				default:
					throw new FileSystemUnknownException();
			}
		}
		#endregion

		#region Upload files
		/// <summary>
		/// Returns the device file id: a byte id on the Original file system, a ushort id on SD, or
		/// 0xFFFF when an SD firmware upgrade was written, which DeleteFile then ignores.
		/// </summary>
		public ushort UploadFile(string filename)
		{
			byte id;
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					// Errors from entering and leaving configuration mode are swallowed so they
					// cannot hide the result of the upload; EndConfiguration runs from finally so
					// it is attempted even when the upload throws.
					try { BeginConfiguration(); }
					catch { }

					try
					{
						id = UploadFileOriginalFileSystem(filename);
					}
					finally
					{
						try { EndConfiguration(); }
						catch { }
					}
					break;
				case FileSystem.SD:

					byte[] header;
					int available;
					DeviceFile file = new DeviceFile(filename);
					Types type = file.Type;
					// A firmware file with a bad checksum is rejected. If it may upgrade this
					// serial number it is written through the firmware channel and the method
					// returns at once; if it may only be carried as a portable file it is stored
					// as a Custom file; otherwise it is rejected.
					if (type == Types.UpgradeFirmware)
					{
						Firmware firmware = file.Firmware;
						if (!firmware.IsChecksumCorrect())
							throw new FirmwareFileException(Properties.Resources.FirmwareFileNotRecognised);

						if (!firmware.IsUpgradeAllowed(this.Identity.SerialNumber))
						{
							if (firmware.IsPortableAllowed(this.Identity.SerialNumber))
								type = Types.Custom;
							else
								throw new FirmwareFileException(Properties.Resources.FirmwareFileDeviceMismatch);
						}
						else
							return UploadFirmwareSDFileSystem(filename);
					}
					if (type == Types.Custom)
					{
						// The Custom header is 60 bytes: the file's last write time at 0, a 1 at
						// byte 4, then from byte 5 the first 51 characters of the base name plus
						// up to 4 characters of the extension including its dot, 55 characters at
						// most, which fills the buffer exactly.
						global::System.Text.Encoding encoding = TachographEncoding.GetEncoding(1);
						ByteArray data = new ByteArray(60);
						data.SetRange(0, ByteArray.FromTimeReal((TimeReal)File.GetLastWriteTime(filename)));
						data[4] = 1;
						data.SetRange(5, encoding.GetBytes(StringHelper.Left(Path.GetFileNameWithoutExtension(filename), 51) + StringHelper.Left(Path.GetExtension(filename), 4)));
						header = data.ToBytes();
					}
					else
						header = file.GetDeviceFileHeader();
					available = FreeBlocks();
					// The size in BlockSize blocks, rounded up, must not exceed the per-file
					// maximum or the free blocks reported by the device; the per-file limit is
					// checked first.
					if (Math.Ceiling(1.0m * file.Length / Protocol.Memory.BlockSize) > Protocol.Memory.MaxBlocksPerFile)
						throw new FileSizeExceededException();
					else if (Math.Ceiling(1.0m * file.Length / Protocol.Memory.BlockSize) > available)
						throw new MemoryFullException(available, file.Length);
					return UploadFileSDFileSystem(filename, type, header);

				default:
					throw new FileSystemUnknownException();
			}
			return id;
		}

		/// <summary>
		/// Uploads file to Original File System.
		/// </summary>
		/// <param name="filename">Path to file.</param>
		/// <returns></returns>
		private byte UploadFileOriginalFileSystem(string filename)
		{
			// Performs the firmware checks again on this path; a firmware file allowed only as
			// portable keeps its content but is stored with the PortableFirmware type.
			byte id = 0;
			DeviceFile file = new DeviceFile(filename);
			Types type = file.Type;
			int length = file.Length;
			bool sdFirmware = false;
			if (type == Types.UpgradeFirmware)
			{
				Firmware firmware = file.Firmware;
				if (!firmware.IsChecksumCorrect())
					throw new FirmwareFileException(Properties.Resources.FirmwareFileNotRecognised);
				if (!firmware.IsUpgradeAllowed(this.Identity.SerialNumber))
				{
					if (firmware.IsPortableAllowed(this.Identity.SerialNumber))
						type = Files.Types.PortableFirmware;
					else
						throw new FirmwareFileException(Properties.Resources.FirmwareFileDeviceMismatch);
				}
				// Byte 4 of the firmware header being 0xaa marks the image that gets the 64-byte
				// skip below.
				if (firmware.GetDeviceFileHeader()[4] == 0xaa)
					sdFirmware = true;
			}
			int available = FreeBlocks();

			using (FileStream s = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				// The skip applies only while the type is still UpgradeFirmware, so a firmware
				// demoted to PortableFirmware is sent whole; the sizes checked and announced to
				// the device are both the reduced length.
				if (type == Files.Types.UpgradeFirmware & sdFirmware)
				{
					length -= 64;
					s.Position = 64;
				}
				if (Math.Ceiling(1.0m * length / Protocol.Memory.BlockSize) > Protocol.Memory.MaxBlocksPerFile)
					throw new FileSizeExceededException();
				else if (Math.Ceiling(1.0m * length / Protocol.Memory.BlockSize) > available)
					throw new MemoryFullException(available, length);
				connection.RequestTimeout = 10;
				// The create reply lists the device blocks reserved for the file, and its first
				// entry doubles as the file id returned to the caller.
				byte[] value = connection.ExecuteCommand(Protocol.OriginalFileCreate(type, length, file.GetDeviceFileHeader()));
				connection.RequestTimeout = connection.DefaultRequestTimeout;
				int n = value.Length;
				byte[] blocks = new byte[n];
				Array.Copy(value, blocks, n);
				id = blocks[0];
				int totalSeconds = 0;
				int totalBytes = (int)Math.Ceiling(1.0m * length / 256);
				OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, 0));
				BinaryReader sr = new BinaryReader(s);
				int read = 0;
				int j = 0;
				byte index = 0;
				while (true)
				{
					// Each write sends one page of up to 256 bytes; the buffer is shrunk to the
					// bytes actually read, so the final page is sent short.
					byte[] buffer = new byte[256];
					read = sr.Read(buffer, 0, 256);
					if (read == 0)
					{
						OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, totalBytes));
						break;
					}
					Array.Resize(ref buffer, read);
					connection.ExecuteCommand(Protocol.OriginalFileWrite(blocks[j], index, buffer));
					// The page index wraps after 255 and moves to the next reserved block,
					// mirroring the read loop in DownloadFile.
					if (index == Byte.MaxValue)
					{
						index = 0;
						j++;
					}
					else
						index++;
					OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, index + (j * 256)));
				}
				sr.Close();
			}
			// The file type is set only after every page is written, with a 30-unit timeout for
			// that command.
			connection.RequestTimeout = 30;
			connection.ExecuteCommand(Protocol.OriginalFileType(id, type));
			connection.RequestTimeout = connection.DefaultRequestTimeout;
			return id;
		}

		/// <summary>
		/// Streams the entire file to the firmware channel in 516-byte chunks and reports progress
		/// in bytes; the buffer is always sent at its full length, so a short final read goes out
		/// padded with zeros.
		/// </summary>
		private ushort UploadFirmwareSDFileSystem(string filename)
		{
			using (FileStream f = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				int totalSeconds = 0;
				int totalBytes = (int)f.Length;
				OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, 0));
				int read = 0;
				bool first = true;
				BinaryReader sr = new BinaryReader(f);
				while (true)
				{
					byte[] data = new byte[516];
					read = sr.Read(data, 0, data.Length);
					if (read == 0)
					{
						OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, totalBytes));
						break;
					}
					// Only the first chunk gets the 20-unit timeout; if any chunk times out on
					// acknowledgement it is sent exactly once more with the default timeout, and a
					// second failure propagates.
					if (first)
						connection.RequestTimeout = 20;
					try
					{
						connection.ExecuteCommand(Protocol.WriteFirmware(data));
					}
					catch (AcknowledgeTimeoutException)
					{
						connection.RequestTimeout = connection.DefaultRequestTimeout;
						connection.ExecuteCommand(Protocol.WriteFirmware(data));
					}
					connection.RequestTimeout = connection.DefaultRequestTimeout;
					first = false;
					OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, (int)f.Position));
				}
				sr.Close();
			}
			// 0xFFFF stands for no stored file; DeleteFile skips this id on the SD file system.
			return 0xFFFF;
		}

		private ushort UploadFileSDFileSystem(string filename, Types type, byte[] header)
		{
			using (FileStream f = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				connection.RequestTimeout = 10;
				// The device is told the full file length and the header before any data is
				// written, and replies with the new file's ushort id at offset 0.
				byte[] fileID = connection.ExecuteCommand(Protocol.SDFileCreate((int)f.Length, header));
				connection.RequestTimeout = connection.DefaultRequestTimeout;
				ushort id = ByteArray.ToUInt16(fileID, 0);
				int totalSeconds = 0;
				int totalBytes = (int)f.Length;
				OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, 0));
				int read = 0;
				ushort index = 0;
				BinaryReader sr = new BinaryReader(f);
				while (true)
				{
					// Chunks are 512 bytes with index counting from 0; like the firmware path, the
					// whole buffer is sent, so the last chunk is padded with zeros.
					byte[] data = new byte[512];
					read = sr.Read(data, 0, data.Length);
					if (read == 0)
					{
						OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, totalBytes));
						break;
					}
					connection.ExecuteCommand(Protocol.SDFileWrite(id, index, data));
					OnProgress(new FileProgressEventArgs(totalSeconds, totalBytes, (int)f.Position));
					index++;
				}
				// After the data, the file is flagged archived and then given its type with a
				// 10-unit timeout.
				connection.ExecuteCommand(Protocol.SDFileArchived(id, (Bit)true));
				connection.RequestTimeout = 10;
				connection.ExecuteCommand(Protocol.SDFileType(id, type));
				connection.RequestTimeout = connection.DefaultRequestTimeout;
				sr.Close();
				return id;
			}
		}
		#endregion
		
		#region Manage files
		public void DeleteAllFiles()
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					// Deleting on the Original file system gets a 600-unit timeout, the longest
					// used here; the SD commands keep the default timeout.
					connection.RequestTimeout = 600;
					connection.ExecuteCommand(Protocol.OriginalDeleteAllFiles());
					connection.RequestTimeout = connection.DefaultRequestTimeout;
					break;
				case FileSystem.SD:
					connection.ExecuteCommand(Protocol.SDDeleteAllFiles());
					break;
				default:
					throw new FileSystemUnknownException();
			}
		}

		public void DeleteFile(ushort fileID)
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					connection.RequestTimeout = 600;
					connection.ExecuteCommand(Protocol.OriginalDeleteFile((byte)fileID));
					connection.RequestTimeout = connection.DefaultRequestTimeout;
					break;
				case FileSystem.SD:
					// 0xFFFF is the id UploadFile returns for an SD firmware upgrade, so it is
					// treated as nothing to delete.
					if (fileID == 0xFFFF)
						break;
					connection.ExecuteCommand(Protocol.SDDeleteFile(fileID));
					break;
				default:
					throw new FileSystemUnknownException();
			}
		}

		public void FileStatus(ushort fileID, Files.Status status)
		{
			switch (this.FileSystem)
			{
				case FileSystem.Original:
					// Either way the directory cache is dropped so the next DirectoryList access
					// reflects the new status. On SD only the Archived flag of status reaches the
					// device; other status bits are not sent.
					connection.ExecuteCommand(Protocol.OriginalFileStatus((byte)fileID, status));
					directoryList = null;
					break;
				case FileSystem.SD:
					connection.ExecuteCommand(Protocol.SDFileArchived(fileID, (Bit)((status & Files.Status.Archived) == Files.Status.Archived)));
					directoryList = null;
					break;
				default:
					throw new FileSystemUnknownException();
			}
		}
		#endregion

		#region Factory reset
		public void FactoryReset()
		{
			// Tries the single factory reset command first; if it fails for any reason, the reset
			// is rebuilt from separate steps below.
			try
			{
				connection.RequestTimeout = 15;
				connection.ExecuteCommand(Protocol.FactoryReset());
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
			catch
			{
				// The fallback deletes all files only on device types with a file system, writes
				// one zero byte to the factory reset section, then zeroes every byte of the device
				// status, ignoring DigiDeviceException from the status read or write.
				if (IsFeatureSupported(Feature.HasFileSystem))
					DeleteAllFiles();
				ConfigWrite(Protocol.ConfigSections.FactoryReset, new byte[1]);
				try
				{
					byte[] deviceStatus = this.DeviceStatus;
					for (int i = 0; i < deviceStatus.Length; i++)
					{
						deviceStatus[i] = 0;
					}
					this.DeviceStatus = deviceStatus;
				}
				catch (DigiDeviceException)
				{
				}
			}
		}
		#endregion

		#region Configuration
		#region Device and status configuration
		public DeviceConfiguration DeviceConfiguration
		{
			get
			{
				// Unlike most getters here, this one queries the device on every access; the field
				// only keeps the last object read or written. The device type picks the
				// configuration subclass that parses the bytes, and unlisted types get the base
				// DeviceConfiguration.
				DeviceTypes deviceType = Identity.DeviceType;
				byte[] deviceConfiguration = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceConfiguration));
				switch (deviceType)
				{
					case DeviceTypes.digifobpro:
						this.deviceConfiguration = new digifobproConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digifobpro2:
						this.deviceConfiguration = new digifobpro2Configuration(deviceConfiguration);
						break;
					case DeviceTypes.digifobpro3:
						this.deviceConfiguration = new digifobpro3Configuration(deviceConfiguration);
						break;
					case DeviceTypes.digivu:
						this.deviceConfiguration = new digivuConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digivu2:
						this.deviceConfiguration = new digivu2Configuration(deviceConfiguration);
						break;
					case DeviceTypes.digivu3:
						this.deviceConfiguration = new digivu3Configuration(deviceConfiguration);
						break;
					case DeviceTypes.digipostpro:
						this.deviceConfiguration = new digipostproConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digipostpro2:
						this.deviceConfiguration = new digipostpro2Configuration(deviceConfiguration);
						break;
					case DeviceTypes.digidl:
						this.deviceConfiguration = new digidlConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digidleex:
						this.deviceConfiguration = new digiDLeexConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digiTRK:
						this.deviceConfiguration = new digiTRKConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digidlb:
						this.deviceConfiguration = new digidlbConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digidlh:
						this.deviceConfiguration = new digidlhConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.digidls:
						this.deviceConfiguration = new digidlsConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.FMSGPSMod:
						this.deviceConfiguration = new FMSGPSModConfiguration(deviceConfiguration);
						break;
					case DeviceTypes.vTach:
						this.deviceConfiguration = new vTachConfiguration(deviceConfiguration);
						break;
					default:
						this.deviceConfiguration = new DeviceConfiguration(deviceConfiguration);
						break;
				}
				return this.deviceConfiguration;
			}
			set
			{
				// The bytes are written first and the cache is replaced only if the write did not
				// throw; the other configuration setters below follow the same order.
				ConfigWrite(Protocol.ConfigSections.DeviceConfiguration, value.ToBytes());
				this.deviceConfiguration = value;
			}
		}
		#endregion

		#region LAN and uMTS configuration
		#region DeviceStatus and current status
		public byte[] DeviceStatus
		{
			get
			{
				// Status is read fresh on each access at index 0x00; FactoryReset reads and writes
				// it through this property.
				return connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceStatus, 0x00));
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.DeviceStatus, value);
			}
		}

		public byte[] CurrentStatus(byte index)
		{
			return connection.ExecuteCommand(Protocol.CurrentStatus(index));
		}
		#endregion

		#region GPRS configuration
		#region WiFi Access Points
		public WiFiAccessPoints WiFiAccessPoints
		{
			get
			{
				if (wifiAccessPoints == null)
				{
					// Builds the collection with three delegates that map access point positions
					// onto the four indexed device sections WiFi, LAN, Server and Proxy.
					wifiAccessPoints = new WiFiAccessPoints(
						new WiFiAccessPointsReplace(
						delegate(byte position, WiFiConnection wifi, LANConnection lan, ServerConfiguration server, ProxyServer proxy)
						{
							// Replacing a position writes all four sections at that same index, so
							// the four stay aligned for one access point.
							ConfigWrite(Protocol.IndexedSections.WiFi, position, wifi.ToBytes());
							ConfigWrite(Protocol.IndexedSections.LAN, position, lan.ToBytes());
							ConfigWrite(Protocol.IndexedSections.Server, position, server.ToBytes());
							ConfigWrite(Protocol.IndexedSections.Proxy, position, proxy.ToBytes());
						}
						),
						new WiFiAccessPointsClear(
						delegate()
						{
							// Clearing writes an empty WiFiConnection to positions 0 to 9 and
							// leaves the LAN, server and proxy sections as they are.
							for (byte position = 0; position < 10; position++)
							{
								ConfigWrite(Protocol.IndexedSections.WiFi, position, new WiFiConnection().ToBytes());
							}
						}),
						new WiFiAccessPointsInsertAt(
						delegate(byte position)
						{
							WiFiConnection wifi = new WiFiConnection(connection.ExecuteCommand(Protocol.ConfigRead(Protocol.IndexedSections.WiFi, position)));
							// Related sections are read only for a WiFi entry the collection
							// accepts as valid; otherwise defaults are inserted, saving three
							// reads per empty slot.
							if (wifiAccessPoints.IsValid(wifi))
							{
								LANConnection lan = new LANConnection(connection.ExecuteCommand(Protocol.ConfigRead(Protocol.IndexedSections.LAN, position)));
								ServerConfiguration server = new ServerConfiguration(connection.ExecuteCommand(Protocol.ConfigRead(Protocol.IndexedSections.Server, position)));
								ProxyServer proxy = new ProxyServer(connection.ExecuteCommand(Protocol.ConfigRead(Protocol.IndexedSections.Proxy, position)));
								wifiAccessPoints.InsertAt(position, wifi, lan, server, proxy);
							}
							else
							{
								wifiAccessPoints.InsertAt(position, wifi, new LANConnection(), new ServerConfiguration(), new ProxyServer());
							}
						}));
				}
				return wifiAccessPoints;
			}
		}

		public WiFiAccessPoint WiFiAccessPoint
		{
			get
			{
				if (wifiAccessPoint == null)
				{
					byte[] wiFi = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.WiFiAccessPoint));
					wifiAccessPoint = new WiFiAccessPoint(wiFi);
				}
				return wifiAccessPoint;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.WiFiAccessPoint, value.ToBytes());
				wifiAccessPoint = value;
			}
		}
		#endregion

		#region LAN Connection
		public LANConnection LANConnection
		{
			get
			{
				if (lanConnection == null)
				{
					byte[] lan = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.LANConnection));
					lanConnection = new LANConnection(lan);
				}
				return lanConnection;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.LANConnection, value.ToBytes());
				lanConnection = value;
			}
		}
		#endregion

		#region Mobile Networks
		public MobileNetwork MobileNetwork
		{
			get
			{
				if (mobileNetwork == null)
				{
					// Section 67 is also the first of the twelve network slots that MobileNetworks
					// reads, so this property sees the entry at position 0.
					byte[] network = connection.ExecuteCommand(Protocol.ConfigRead(67));
					mobileNetwork = new MobileNetwork(network);
				}
				return mobileNetwork;
			}
			set
			{
				ConfigWrite(67, value.ToBytes());
				mobileNetwork = value;
			}
		}

		public MobileNetworks MobileNetworks
		{
			get
			{
				if (mobileNetworks == null)
				{
					// Section 66 holds the sequence data and is written back through the delegate;
					// the networks themselves occupy sections 67 to 78, twelve in all.
					byte[] sequence = connection.ExecuteCommand(Protocol.ConfigRead(66));
					mobileNetworks = new MobileNetworks(sequence,
						new SetConfiguration(
						delegate(byte[] data)
						{
							ConfigWrite(66, data);
						}));
					for (int i = 0; i < 12; i++)
					{
						byte[] network = connection.ExecuteCommand(Protocol.ConfigRead((byte)(67 + i)));
						mobileNetworks.Add(new MobileNetwork(network));
					}
				}
				return mobileNetworks;
			}
			set
			{
				// Networks are written in order from section 67 and the remaining slots are
				// cleared with 96 zero bytes: 3 networks fill 67 to 69 and zero 70 to 78. The
				// cache is dropped rather than replaced, so the next read reloads from the device.
				int i = 0;
				foreach (MobileNetwork network in value)
				{
					ConfigWrite((byte)(67 + i), network.ToBytes());
					i++;
				}
				for (; i < 12; i++)
				{
					ConfigWrite((byte)(67 + i), new byte[96]);
				}
				mobileNetworks = null;
			}
		}

		public MobileNetworkInfo MobileNetworkInfo()
		{
			// The version section must be readable; sections 118 and 119 are optional, and a
			// DigiDeviceException from either leaves an empty array for that part.
			byte[] version = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.MobileNetworkInfo));
			byte[] connectedNetwork = new byte[0];
			try
			{
				connectedNetwork = connection.ExecuteCommand(Protocol.ConfigRead(118));
			}
			catch (DigiDeviceException)
			{

			}
			byte[] attachedNetworks = new byte[0];
			try
			{
				attachedNetworks = connection.ExecuteCommand(Protocol.ConfigRead(119));
			}
			catch (DigiDeviceException)
			{

			}
			return new MobileNetworkInfo(version, connectedNetwork, attachedNetworks);
		}
		#endregion

		#region Proxy Server
		public ProxyServer ProxyServer
		{
			get
			{
				if (proxyServer == null)
				{
					byte[] proxy = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.ProxyServer));
					proxyServer = new ProxyServer(proxy);
				}
				return proxyServer;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.ProxyServer, value.ToBytes());
				proxyServer = value;
			}
		}
		#endregion

		#region Server Configuration
		public ServerConfiguration ServerConfiguration
		{
			get
			{
				if (serverConfiguration == null)
				{
					byte[] server = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.ServerConfiguration));
					serverConfiguration = new ServerConfiguration(server);
				}
				return serverConfiguration;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.ServerConfiguration, value.ToBytes());
				serverConfiguration = value;
			}
		}

		public ServerConfiguration FileForwardingServer
		{
			get
			{
				if (fileForwardingServer == null)
				{
					byte[] server = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.ServerConfiguration));
					fileForwardingServer = new ServerConfiguration(server);
				}
				return fileForwardingServer;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.ServerConfiguration, value.ToBytes());
				fileForwardingServer = value;
			}
		}
		#endregion

		#region WiFi Connection
		public WiFiConnection WiFiConnection
		{
			get
			{
				if (wifiConnection == null)
				{
					byte[] wifi = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.Wifi));
					wifiConnection = new WiFiConnection(wifi);
				}
				return wifiConnection;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.Wifi, value.ToBytes());
				wifiConnection = value;
			}
		}

		public WiFiConnections WiFiConnections
		{
			get
			{
				if (wifiConnections == null)
				{
					wifiConnections = new WiFiConnections();
					// Reads indexed WiFi sections 0 to 15 and stops at the first entry with an
					// empty SSID, so later entries after a gap are not loaded.
					for (byte i = 0; i < 16; i++)
					{
						WiFiConnection wifi = new WiFiConnection(connection.ExecuteCommand(Protocol.ConfigRead(Protocol.IndexedSections.WiFi, i)));
						if (string.IsNullOrEmpty(wifi.SSID)) break;
						wifiConnections.Add(wifi);
					}
				}
				return wifiConnections;
			}
			set
			{
				byte i = 0;
				// The given connections are written from index 0 and the rest of the 16 slots are
				// filled with 194 zero bytes, which reads back as an empty SSID and ends the
				// getter's scan there.
				foreach (WiFiConnection wifi in value)
				{
					ConfigWrite(Protocol.IndexedSections.WiFi, i, wifi.ToBytes());
					i++;
				}
				for (; i < 16; i++)
					ConfigWrite(Protocol.IndexedSections.WiFi, i, new byte[194]);
				wifiConnections = value;
			}
		}
		#endregion

		#region N8000 / File forwarding
		public FileForwarding FileForwarding
		{
			get
			{
				if (fileForwarding == null)
				{
					byte[] config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.FileForwarding));
					fileForwarding = new FileForwarding(config);
					// The main section gives the parameter list; each parameter's value is then
					// read from its own indexed section and decoded as an IA5 string.
					for (byte i = 0; i < fileForwarding.FileForwardingParameters.Length; i++)
					{
						config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.FileForwardingParamValues, i));
						fileForwarding.FileForwardingParameters[i].Value = ByteArray.ToIA5String(config);
					}
				}
				return fileForwarding;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.FileForwarding, value.ToBytes());
				for (byte i = 0; i < value.FileForwardingParameters.Length; i++)
				{
					// Each parameter value is written as a 128-byte buffer, its IA5 bytes at the
					// start and zeros after.
					ByteArray data = new ByteArray(128);
					data.SetRange(0, ByteArray.FromIA5String(value.FileForwardingParameters[i].Value));
					ConfigWrite(Protocol.ConfigSections.FileForwardingParamValues, i, data.ToBytes());
				}
				fileForwarding = value;
			}
		}
		#endregion
		#endregion

		#region WiFi Scan
		public WiFiScanInfoCollection WiFiScan()
		{
			WiFiScanInfoCollection results = new WiFiScanInfoCollection();
			// The scan gets a 600-unit timeout before the timeout is put back to the default.
			connection.RequestTimeout = 600;
			byte[] response = connection.ExecuteCommand(Protocol.WiFiScan());
			connection.RequestTimeout = connection.DefaultRequestTimeout;

			// The reply is ASCII text with one network per CRLF line; empty lines are dropped.
			string[] scannedWifiNetworks = global::System.Text.Encoding.ASCII.GetString(response, 0, response.Length).Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);

			foreach (string wifiInfo in scannedWifiNetworks)
			{
				try
				{
					// Fields 1 and 3 become bytes and field 4 is the name without quotes: a line
					// a,3,b,7,"Net" yields 3, 7 and Net. Lines with too few fields or non-numeric
					// values are skipped silently.
					string[] parts = wifiInfo.Split(new char[] { ',' });
					results.Add
						(
						new WiFiScanInfo
						(
						Convert.ToByte(parts[1]),
						Convert.ToByte(parts[3]),
						parts[4].Replace("\"", "")
						)
						);

				}
				catch { }
			}
			return results;
		}
		#endregion

		#region VU Download Options
		public VUDownloadOptions VUDownloadOptions
		{
			get
			{
				if (vuDownloadOptions == null)
				{
					vuDownloadOptions = new VUDownloadOptions();

					// Four sections are always read; the date-range section is read only on
					// devices that support it, and the setter writes the same set under the same
					// check.
					byte[] config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.VULatest));
					vuDownloadOptions.LatestBytes = config;

					config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.VUAll));
					vuDownloadOptions.AllBytes = config;

					config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.VUCustom));
					vuDownloadOptions.CustomBytes = config;

					config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.VUSpecial));
					vuDownloadOptions.Special = config;

					if (IsFeatureSupported(Feature.VUDownloadDateRange))
					{
						config = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.VUDownloadDateRange));
						vuDownloadOptions.DownloadDateRangeBytes = config;
					}
				}
				return vuDownloadOptions;
			}
			set
			{
				ConfigWrite(Protocol.ConfigSections.VULatest, value.LatestBytes);
				ConfigWrite(Protocol.ConfigSections.VUAll, value.AllBytes);
				ConfigWrite(Protocol.ConfigSections.VUCustom, value.CustomBytes);
				ConfigWrite(Protocol.ConfigSections.VUSpecial, value.Special);
				if (IsFeatureSupported(Feature.VUDownloadDateRange))
				{
					ConfigWrite(Protocol.ConfigSections.VUDownloadDateRange, value.DownloadDateRangeBytes);
				}
				vuDownloadOptions = value;
			}
		}
		#endregion
		#endregion

		#region EEPROM and I2C methods
		/// <summary>
		/// These members return empty data or do nothing and send no command to the device.
		/// </summary>
		public byte[] EEPROMRead(uint address, ushort length)
		{
			return new byte[0];
		}

		public void EEPROMWrite(uint address, byte[] data)
		{
		}

		public void EEPROMWrite(byte[] data)
		{
		}

		public byte[] I2CCommand(byte address, byte readLength, byte[] payload)
		{
			return Array.Empty<byte>();
		}
		#endregion

		#region Generic Configuration methods
		/// <summary>
		/// Reads any section by number without touching the caches held by the typed properties.
		/// </summary>
		public byte[] ConfigRead(byte section)
		{
			return connection.ExecuteCommand(Protocol.ConfigRead(section));
		}

		public void ConfigWrite(byte section, byte[] data)
		{
            string answerHello = null;
			// Before the first write, a Hello request decides the mode: if it throws, the device
			// is treated as unlocked for the rest of this object's life and plain writes are used
			// from then on.
			if (isLockedDevice && !isUnlocked)
			{
				try
				{
                    answerHello = ByteArray.ToIA5String(connection.ExecuteCommand(Protocol.Hello()));
                }
				catch 
				{ 
					isLockedDevice = false; 
				}

				if (answerHello != null)
				{
					// The session value comes from Numeric.Decrypt of the Hello reply, and the
					// device is answered with Numeric.Encrypt of that value halved (integer
					// division). If Authenticate throws, isUnlocked stays false and the next write
					// repeats the exchange.
					sessionId  = Numeric.Decrypt(answerHello); 
					string encValue = Numeric.Encrypt(sessionId/2);

					connection.ExecuteCommand(Protocol.Authenticate(ByteArray.FromIA5String(encValue)));
					isUnlocked = true; // Unlock device only once per session
				}
			}
			// A locked device gets every write tagged with sessionId; this holds even after
			// authentication, since only isLockedDevice decides the command form.
			if (isLockedDevice)
				connection.ExecuteCommand(Protocol.ConfigWrite(sessionId, section, data));
			else
                connection.ExecuteCommand(Protocol.ConfigWrite(section, data));
		}

		/// <summary>
		/// Same Hello and Authenticate handshake as the two-argument overload, sharing its flags
		/// and sessionId, but writing one entry of an indexed section.
		/// </summary>
		internal void ConfigWrite(byte section, byte index, byte[] data)
		{
            string answerHello = null;
			if (isLockedDevice && !isUnlocked)
			{
				try
				{
					answerHello = ByteArray.ToIA5String(connection.ExecuteCommand(Protocol.Hello()));
                }
				catch
				{ 
					isLockedDevice = false; 
				}

				if (answerHello != null)
				{
					sessionId  = Numeric.Decrypt(answerHello);
					string encValue = Numeric.Encrypt(sessionId / 2);

					connection.ExecuteCommand(Protocol.Authenticate(ByteArray.FromIA5String(encValue)));
					isUnlocked = true; // Unlock device only once per session
				}
			}
			if (isLockedDevice)
				connection.ExecuteCommand(Protocol.ConfigWrite(sessionId, section, index, data));
			else
				connection.ExecuteCommand(Protocol.ConfigWrite(section, index, data));
		}
		#endregion

		public bool IsBatteryLow{get; internal set;}

		/// <summary>
		/// Gets the device's battery level from 0-100%.
		/// </summary>
		public int BatteryLevel()
		{
			// The reply's first byte is a level code: 5 means 0 to 20 percent and returns 0, codes
			// 0 to 4 return (code + 1) * 20 so code 2 gives 60, and any higher code is treated as
			// external power and returns 100.
			byte[] response = connection.ExecuteCommand(Protocol.BatteryLevel());
			if (response[0] == 5)
				return 0; // 0 <= battery level <= 20%
			else if (response[0] >= 0 && response[0] < 5)
				return (response[0] + 1) * 20;
			else
				return 100; // external power
		}

		/// <summary>
		/// Checks if the specified feature is supported by the current device type and firmware.
		/// </summary>
		/// <param name="feature">Feature to check.</param>
		/// <returns></returns>
		public bool IsFeatureSupported(Feature feature)
		{
			// Each answer depends on the cached device type and, for some features, on a minimum
			// firmware version: a digifobpro at firmware 1.50 supports AutoDeleteMode but not
			// Printer, which needs 1.51. Features not listed return false.
			switch (feature)
			{
				case Feature.AutoArchive:
					return Array.IndexOf(new DeviceTypes[] { 
						DeviceTypes.digivu, DeviceTypes.digivu2,DeviceTypes.digivu3,
						DeviceTypes.digifobpro, DeviceTypes.digifobpro2,DeviceTypes.digifobpro3},
						Identity.DeviceType) >= 0;
				case Feature.AutoDeleteMode:
					return
						Identity.DeviceType == DeviceTypes.digivu ||
						Identity.DeviceType == DeviceTypes.digivu2 ||
						Identity.DeviceType == DeviceTypes.digivu3 ||
						(Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(1, 50)) ||
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3;
				case Feature.CurrentStatus:
					return Array.IndexOf(new DeviceTypes[] { 
						DeviceTypes.digidl, DeviceTypes.digidleex, DeviceTypes.digiTRK,
						DeviceTypes.digidlb, DeviceTypes.digidls,DeviceTypes.digidlh , DeviceTypes.FMSGPSMod },
						Identity.DeviceType) >= 0;
				case Feature.DeviceStatus:
					return Array.IndexOf(new DeviceTypes[] {
						DeviceTypes.digidl, DeviceTypes.digidleex, DeviceTypes.digiTRK },
						Identity.DeviceType) >= 0;
				case Feature.DownloadSpeed:
					return
						(Identity.DeviceType == DeviceTypes.digivu && this.FirmwareVersion >= new FirmwareVersion(1, 4)) ||
						Identity.DeviceType == DeviceTypes.digivu2 ||
						Identity.DeviceType == DeviceTypes.digivu3 ||
						(Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(2, 0)) ||
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3;
				case Feature.FactoryReset:
					return
						Array.IndexOf(new DeviceTypes[] {DeviceTypes.digidl, DeviceTypes.digidleex, DeviceTypes.digiTRK,
                            DeviceTypes.TagMod, DeviceTypes.KlineMod, DeviceTypes.CBMod}, this.Identity.DeviceType) >= 0 ||
						(this.Identity.DeviceType == DeviceTypes.FMSGPSMod && this.FirmwareVersion >= new FirmwareVersion(1, 7)) ||
						(this.Identity.DeviceType == DeviceTypes.digidlh && this.FirmwareVersion >= new FirmwareVersion(1, 9));
				case Feature.FirmwareUpgradeable:
					return true;
				// This list is exclusive: every device type not named here is taken to have a file
				// system.
				case Feature.HasFileSystem:
					return Array.IndexOf(new DeviceTypes[] { 
						DeviceTypes.digiTRK,DeviceTypes.TesterMod, DeviceTypes.FMSGPSMod, DeviceTypes.TagMod, DeviceTypes.KlineMod, DeviceTypes.CBMod, DeviceTypes.vTachDriverKey }, 
						this.Identity.DeviceType) == -1;
				// Also exclusive: fast delete-all is assumed for every type except the three
				// named.
				case Feature.HasFastDeleteAll:
					return Array.IndexOf(new DeviceTypes[] {
						DeviceTypes.digivu, DeviceTypes.digifobpro, DeviceTypes.digipostpro },
						Identity.DeviceType) == -1;
				case Feature.IsBatteryPowered:
					return Array.IndexOf(new DeviceTypes[] { 
						DeviceTypes.digifobpro2,DeviceTypes.digifobpro3 },
						Identity.DeviceType) >= 0;
				case Feature.Modem:
					return
						Identity.DeviceType == DeviceTypes.digifobpro &&
						this.FirmwareVersion >= new FirmwareVersion(2, 0);
				case Feature.PowerSave:
					return
						Identity.DeviceType == DeviceTypes.digifobpro;
				case Feature.Printer:
					return
						Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(1, 51);
				case Feature.SpecialDownloadIncludeActivity:
					return
						Identity.DeviceType == DeviceTypes.digivu ||
						Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(1, 50);
				case Feature.VUDownloadLog:
					return
						Identity.DeviceType == DeviceTypes.digivu ||
						Identity.DeviceType == DeviceTypes.digivu2 ||
						Identity.DeviceType == DeviceTypes.digivu3 ||
						(Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(1, 50)) ||
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3;
				case Feature.VUDownloadDateRange:
					return
						Identity.DeviceType == DeviceTypes.digivu && this.FirmwareVersion >= new FirmwareVersion(2,4);
				case Feature.VUDownloadSinceLast:
					return
						Identity.DeviceType == DeviceTypes.digivu ||
						Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(1, 50);
				case Feature.VUDownloadVULast:
					return
						(Identity.DeviceType == DeviceTypes.digivu && this.FirmwareVersion >= new FirmwareVersion(1, 8))
						|| (Identity.DeviceType == DeviceTypes.digifobpro && this.FirmwareVersion >= new FirmwareVersion(2, 4));
				case Feature.UsesTimeZone:
					return Identity.DeviceType == DeviceTypes.digifobpro ||
						Identity.DeviceType == DeviceTypes.digipostpro;
				case Feature.UsesLocalTimeOffset:
					return Identity.DeviceType == DeviceTypes.digifob ||
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3 ||
						Identity.DeviceType == DeviceTypes.digipostpro2;
				case Feature.IsMassStorageDevice:
					return
						Identity.DeviceType == DeviceTypes.digivu2 ||
						Identity.DeviceType == DeviceTypes.digivu3 ||
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3;
				case Feature.UsesClockChip:
					return
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3 ||
						Identity.DeviceType == DeviceTypes.digipostpro2;
				case Feature.IsMultilingual:
					return
						Identity.DeviceType == DeviceTypes.digifobpro2 ||
						Identity.DeviceType == DeviceTypes.digifobpro3 ||
						Identity.DeviceType == DeviceTypes.digipostpro2;
				case Feature.UsesAutomaticWiFi:
					return
						Array.IndexOf(new DeviceTypes[] {
						DeviceTypes.FMSGPSMod, DeviceTypes.TagMod, DeviceTypes.KlineMod, DeviceTypes.CBMod },
						this.Identity.DeviceType) >= 0;
				case Feature.UsesWiFiAdaptor:
					return
						(this.Identity.DeviceType == DeviceTypes.digifobpro2 && this.FirmwareVersion >= new FirmwareVersion(1, 7))
						|| (this.Identity.DeviceType == DeviceTypes.digifobpro3);
				case Feature.UsesWiFiScan:
					return
						Array.IndexOf(new DeviceTypes[] {
						DeviceTypes.digipostpro2, DeviceTypes.digifobpro2, DeviceTypes.digidl, DeviceTypes.digidleex },
						this.Identity.DeviceType) >= 0;
				case Feature.ChooseServerType:
					return
						this.Identity.DeviceType == DeviceTypes.digipostpro2;
				case Feature.PrepareForStoneridgeSmart2:
					return this.Identity.DeviceType == DeviceTypes.digivu2
							&& FirmwareVersion >= new FirmwareVersion(2, 16);
				default:
					return false;
			}
		}
		#endregion

		private static string TrimFromNullChar(string text)
		{
			// Cuts the string at its first NUL, so a fixed-width field "AB12" followed by padding
			// zeros becomes "AB12"; text without a NUL comes back unchanged.
			int index = text.IndexOf('\0');
			if (index >= 0)
				return text.Substring(0, index);
			return text;
		}

		#region Directory listing delegates
		/// <summary>
		/// Used as the refresh delegate for DirectoryList on the Original file system; it also
		/// counts unarchived entries that need archiving through its out parameter.
		/// </summary>
		private List<DirectoryListItem> original_DirectoryList(out int requiresArchiving)
		{
			requiresArchiving = 0;
			List<DirectoryListItem> list = new List<DirectoryListItem>();
			// The directory reply lists one byte id per file, and each id then costs one more info
			// request.
			connection.RequestTimeout = 5;
			byte[] response = connection.ExecuteCommand(Protocol.OriginalFileDirectory());
			connection.RequestTimeout = connection.DefaultRequestTimeout;
			byte[] blocks = response;
			for (int pos = 0; pos < blocks.Length; pos++)
			{
				response = connection.ExecuteCommand(Protocol.OriginalFileInfo(blocks[pos]));
				// Info layout: byte 0 packs type and status, length as UInt24 at 1, TimeReal at 4,
				// and 56 bytes of info text from 8.
				DirectoryListItem item = new DirectoryListItem(
					blocks[pos],
					response[0], // type, status
					ByteArray.ToUInt24(response, 1),
					ByteArray.ToTimeReal(response, 4), // timestamp
					ByteArray.Subbyte(response, 8, 56)); // info text

				// Archive required for VU data, Driver Card and Workshop Card
				if ((item.Status & Files.Status.Archived) != Files.Status.Archived)
				{
					if (item.Type == Files.Types.DriverCard ||
						item.Type == Files.Types.WorkshopCard ||
						item.Type == Files.Types.VehicleUnit)
						requiresArchiving++;
				}

				list.Add(item);
			}
			return list;
		}

		/// <summary>
		/// Refresh delegate for DirectoryList on SD; it also drops the unarchived-files cache so
		/// the next UnarchivedFiles call rereads the device.
		/// </summary>
		private List<DirectoryListItem> sd_DirectoryList(out int requiresArchiving)
		{
			requiresArchiving = 0;
			unarchivedFiles = null; // reload
			List<DirectoryListItem> list = new List<DirectoryListItem>();

			// Ids are scanned from 0 up to 4095 and the first empty reply ends the listing, the
			// same limit and layout that UnarchivedFiles uses.
			for (ushort id = 0; id < 4096; id++)
			{
				byte[] response = connection.ExecuteCommand(Protocol.SDFileDirectory(id));
				if (response.Length == 0) break;

				DirectoryListItem item = new DirectoryListItem(
					ByteArray.ToUInt16(response, 0),
					(Bit)response[2], // status
					response[3], // type
					ByteArray.ToUInt24(response, 4), // length
					ByteArray.ToTimeReal(response, 7), // timestamp
					ByteArray.Subbyte(response, 11, 120)); // data

				// Archive required for VU data and Driver Card
				if ((item.Status & Files.Status.Archived) != Files.Status.Archived)
				{
					// Unlike the Original listing, only driver card and VU files count toward
					// archiving here; workshop card files do not.
					if (item.Type == Files.Types.DriverCard ||
						item.Type == Files.Types.VehicleUnit)
						requiresArchiving++;
				}

				list.Add(item);
			}
			return list;
		}

		#endregion
	}
}
