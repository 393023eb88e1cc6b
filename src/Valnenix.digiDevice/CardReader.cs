using System;
using System.IO;
using System.Text;
using System.Threading;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// Represents a digiCard Reader.
	/// </summary>
	public class CardReader
	{
		private ConnectionBase connection;
		private CardReadProgressEventArgs cardReaderProgress;
		private string name;
		private CardReaderIdentity identity;
		private System.FirmwareVersion version;
		private System.FirmwareVersion languagesVersion;
		private DeviceConfiguration deviceConfiguration;
		private CardReaderLanguages languages;
		private FileSystem fileSystem = FileSystem.Unknown;
		private CompanyCardId companyCardId;
		private Valnenix.digiDevice.ServerConfiguration serverConfiguration;
		private Valnenix.digiDevice.WiFiConnection wifiConnection;

		/// <summary>
		/// Occurs after Tachograph Card has been read.
		/// </summary>
		/// <remarks>
		/// If Tachograph Card has been read, this event will report the progress of the card read operation.
		/// </remarks>
		public event CardReadProgressEventHandler CardReadProgress;

		/// <summary>
		/// Occurs after data has been received by the digiCard Reader.
		/// </summary>
		public event DataEventHandler DataReceived;

		/// <summary>
		/// Occurs after data has been sent to the digiCard Reader.
		/// </summary>
		public event DataEventHandler DataSent;

		/// <summary>
		/// Occurs after file has been uploaded to the digiCard Reader.
		/// </summary>
		/// <remarks>
		/// If a file has been uploaded, this event will report the progress of the file upload operation.
		/// </remarks>
		public event FileProgressEventHandler FileProgress;

		/// <summary>
		/// Raises the CardReadProgress event.
		/// </summary>
		/// <param name="e">A CardReadProgressEventArgs that contains the event data.</param>
		protected virtual void OnCardReadProgress(CardReadProgressEventArgs e)
		{
			if (CardReadProgress != null)
				CardReadProgress(this, e);
		}

		/// <summary>
		/// Raises the DataReceived event.
		/// </summary>
		/// <param name="e">A DataEventArgs that contains the event data.</param>
		protected virtual void OnDataReceived(DataEventArgs e)
		{
			if (DataReceived != null)
				DataReceived(this, e);
		}

		/// <summary>
		/// Raises the DataSent event.
		/// </summary>
		/// <param name="e">A DataEventArgs that contains the event data.</param>
		protected virtual void OnDataSent(DataEventArgs e)
		{
			if (DataSent != null)
				DataSent(this, e);
		}

		/// <summary>
		/// Raises the FileProgress event.
		/// </summary>
		/// <param name="e">A FileProgressEventArgs that contains the event data.</param>
		protected virtual void OnFileProgress(FileProgressEventArgs e)
		{
			if (FileProgress != null)
				FileProgress(this, e);
		}

		internal CardReader(ConnectionBase connection)
		{
			this.connection = connection;

			// Connection traffic is passed on as this reader's DataReceived and DataSent events.
			connection.DataReceived += new DataEventHandler(connection_DataReceived);
			connection.DataSent += new DataEventHandler(connection_DataSent);
		}

		/// <summary>
		/// The finalizer unhooks the connection events so that the connection no longer holds this
		/// reader.
		/// </summary>
		~CardReader()
		{
			Close();
		}

		internal void Close()
		{
			if (connection != null)
			{
				// Handlers are removed with new delegates to the same methods, which matches the
				// ones added in the constructor.
				connection.DataReceived -= new DataEventHandler(connection_DataReceived);
				connection.DataSent -= new DataEventHandler(connection_DataSent);
				connection = null;
			}
		}

		private void connection_DataReceived(Object sender, DataEventArgs e)
		{
			OnDataReceived(e);
		}

		private void connection_DataSent(Object sender, DataEventArgs e)
		{
			OnDataSent(e);
		}

		/// <summary>
		/// Adds each received data length to the running progress, only while a card read has set a
		/// maximum above zero; before the card size is known no progress is reported this way.
		/// </summary>
		private void tachoCard_DataReceived(Object sender, DataEventArgs e)
		{
			if (e.Data != null && cardReaderProgress.Maximum > 0)
			{
				cardReaderProgress.Value += e.Data.Length;

				OnCardReadProgress(cardReaderProgress);
			}
		}

		/// <summary>
		/// Gets the <see cref="CardReaderType"/> of the digiCard Reader.
		/// </summary>
		/// <value>The <see cref="CardReaderType"/> of the digiCard Reader.</value>
		/// <remarks>
		/// This property uniquely identifies the digiCard Reader.
		/// </remarks>
		public CardReaderType CardReaderType
		{
			get
			{
				// HID connections are digiCard readers; any other connection is treated as PC/SC.
				if (connection is HIDConnection)
					return CardReaderType.digicard;
				else
					return CardReaderType.PCSC;
			}
		}

		/// <summary>
		/// Gets the connection path of the digiCard Reader.
		/// </summary>
		/// <value>The connection path of the digiCard Reader.</value>
		/// <remarks>
		/// This property uniquely identifies the digiCard Reader.
		/// </remarks>
		public string ConnectionPath
		{
			get
			{
				return connection.ConnectionPath;
			}
		}

		/// <summary>
		/// Gets the last time the digiCard Reader sent a status report.
		/// </summary>
		/// <value>The last time the digiCard Reader sent a status report.</value>
		/// <remarks>
		/// This property indicates the last time communication directly occurred with the digiCard Reader.
		/// </remarks>
		public DateTime LastCommandTime
		{
			get
			{
				return connection.LastCommandTime;
			}
		}

		/// <summary>
		/// Gets the friendly name of the digiCard Reader.
		/// </summary>
		/// <value>The name of the digiCard Reader, or <b>null</b> if the digiCard Reader is unknown.</value>
		/// <remarks>
		/// This property is read only.
		/// </remarks>
		public string Name
		{
			get
			{
				// The name is built once and cached; a null or empty result is built again on the
				// next call.
				if (string.IsNullOrEmpty(name))
				{
					switch (CardReaderType)
					{
						case CardReaderType.digicard:
							// Get vendor string from USB device
							string vendorString = ObveRix.Utilities.Hid.ManufacturerString(connection.ConnectionPath);
							string productString = ObveRix.Utilities.Hid.ProductString(connection.ConnectionPath);

							// Some vendors put the vendor string in both manufacturer and
							// product string fields, resulting in duplication.
							productString = productString.Replace(vendorString, "").Trim();

							// Generate readable name for display
							name = string.Format("{0} {1} ({2})", vendorString, productString, Identity.SerialNumber);
							break;

						case CardReaderType.PCSC:
							name = ConnectionPath;
							break;

						default:
							name = null;
							break;
					}
				}

				return name;
			}
		}


		/// <summary>
		/// Gets the identity of the digiCard Reader.
		/// </summary>
		/// <value>The digiCard Reader identity.</value>
		/// <remarks>
		/// Assigning a value to this property has no effect.
		/// </remarks>
		public CardReaderIdentity Identity
		{
			get
			{
				// PC/SC readers have no identity to query, so each call returns a new empty
				// identity that is not cached.
				if (CardReaderType == digiDevice.CardReaderType.PCSC)
					return new CardReaderIdentity();

				if (identity == null)
				{
					// The serial number comes from the USB descriptor; configuration item 1 is
					// passed as a delegate so it is read from the reader only when needed.
					identity = new CardReaderIdentity(ObveRix.Utilities.Hid.SerialNumberString(connection.ConnectionPath),
						delegate()
						{
							// Get Configurtion item 1
							return connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceIdentity));
						});
				}

				return identity;
			}
			// Setting the identity has no effect; it is only ever read from the reader.
			set
			{
			}
		}


		/// <summary>
		/// Gets the digiCard Reader firmware version level.
		/// </summary>
		/// <value>The digiCard Reader firmware version level.</value>
		/// <remarks>
		/// This property is read only.
		/// </remarks>
		public System.FirmwareVersion FirmwareVersion
		{
			get
			{
				if (version == null)
				{
					byte[] response = connection.ExecuteCommand(Protocol.FirmwareVersion());
						version = new System.FirmwareVersion(response);
				}

				return version;
			}
		}

		/// <summary>
		/// Gets the digiCard Reader languages version level.
		/// </summary>
		/// <value>The digiCard Reader languages version level.</value>
		/// <remarks>
		/// This property is read only.
		/// </remarks>
		public System.FirmwareVersion LanguagesVersion
		{
			get
			{
				if (languagesVersion == null)
				{
					// Only digifob reads its languages version from configuration item 6;
					// digicard2 gets 0.0 and other types return null without caching.
					switch (Identity.DeviceType)
					{
						case DeviceTypes.digifob:
							byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.LanguagesVersion));
								languagesVersion = new System.FirmwareVersion(response);

							break;

						case DeviceTypes.digicard2:
							languagesVersion = new System.FirmwareVersion(0, 0);
							break;

						default:
							return null;
					}
				}

				return languagesVersion;
			}
		}

		/// <summary>
		/// Writes a short message to a digiCard Readers display.
		/// </summary>
		/// <param name="x1">The X coordinate of the top left corner of the display window.</param>
		/// <param name="y1">The Y coordinate of the top left corner of the display window.</param>
		/// <param name="x2">The X coordinate of the bottom right corner of the display window.</param>
		/// <param name="y2">The Y coordinate of the bottom right corner of the display window.</param>
		/// <param name="text">The message.</param>
		/// <remarks>
		/// This method writes a short message to a digiCard Readers display.
		/// </remarks>
		public void Message(byte x1, byte y1, byte x2, byte y2, string text)
		{
			// Format the message bytes
			byte[] messageBytes = Protocol.Message(x1, y1, x2, y2, text);

			// Send message bytes to digiCard Reader
			connection.ExecuteCommand(messageBytes);
		}

		/// <summary>
		/// Gets and sets the digiCard Reader configuration.
		/// </summary>
		public DeviceConfiguration DeviceConfiguration
		{
			get
			{
				if (deviceConfiguration == null)
				{
					DeviceTypes deviceType = Identity.DeviceType;

					// Get Configuration item 2
					byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceConfiguration));

					// Configuration item 2 is parsed as a digifob configuration only for digifob
					// readers.
					if (deviceType == DeviceTypes.digifob)
						deviceConfiguration = new digifobConfiguration(response);
					else
						deviceConfiguration = new DeviceConfiguration(response);
				}

				return deviceConfiguration;
			}
			set
			{
				// Set Configuration item 2
				connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.DeviceConfiguration, value.ToBytes()));

				deviceConfiguration = value;
			}
		}

		/// <summary>
		/// Disables a digiCard Reader feature.
		/// </summary>
		/// <param name="index">The index of the CardReaderFeature to disable.</param>
		/// <remarks>
		/// This method disables a feature.
		/// You should call the GetFeatures method first to ensure the 
		/// feature is enabled and therefore can be disabled.
		/// </remarks>
		public void FeatureDisable(byte index)
		{
			connection.ExecuteCommand(Protocol.FeatureDisable(index));
		}

		/// <summary>
		/// Enables a digiCard Reader feature.
		/// </summary>
		/// <param name="index">The index of the feature to enable.</param>
		/// <remarks>
		/// This method enables a feature.
		/// You should call the GetFeatures method first to ensure the 
		/// feature is disabled and therefore can be enabled.
		/// </remarks>
		public void FeatureEnable(byte index)
		{
			// Calculate the PIN code from the serial number..
			byte[] encryptedPIN = System.ByteArray.FromIA5String(
				ObveRix.Cryptography.Numeric.Encrypt(
					Convert.ToInt32("1" + Identity.SerialNumber.Substring(Identity.SerialNumber.Length - 6))));

			// ..and use it to enable the feature
			connection.ExecuteCommand(Protocol.FeatureEnable(index, encryptedPIN));
		}

		/// <summary>
		/// Gets and sets the digiCard Reader languages.
		/// </summary>
		/// <value>The digiCard Reader configuration.</value>
		/// <remarks>
		/// This property is read/write allowing a digiCard Reader configuration to be set.
		/// </remarks>
		public CardReaderLanguages Languages
		{
			get
			{
				if (languages == null)
				{
					// Get Configurtion item 5
					byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceLanguages));

					// The languages object gets setLanguages so that changing languages writes
					// configuration item 5 back to the reader.
					languages = new CardReaderLanguages(response, setLanguages);
				}

				return languages;
			}
		}

		private void setLanguages(byte[] data)
		{
				// Set Configuration item 5
				connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.DeviceLanguages, data));
		}

		/// <summary>
		/// Restores the digiCard Reader to its originating state.
		/// </summary>
		/// <remarks>
		/// This method restores the digiCard Reader to the last state it was restored in a factory.
		/// Any customisation of configuration after this point is lost.
		/// Any files uploaded after this time will no longer be found.
		/// </remarks>
		public void Restore()
		{
			connection.ExecuteCommand(Protocol.Restore(0));
		}

		/// <summary>
		/// Gets the file system used by this digiCard Reader.
		/// </summary>
		public FileSystem FileSystem
		{
			get
			{
				// Zero means not yet probed; the probe runs once and its result is cached for the
				// life of this object.
				if (fileSystem == FileSystem.Unknown)
				{
					try
					{
						// Query the number of free SD blocks
						connection.ExecuteCommand(Protocol.SDFreeBlocks());

						// If SD card present, then SD file system
						fileSystem = FileSystem.SD;
					}
					catch // No SD card, no free blocks count
					{
						fileSystem = FileSystem.Original;
					}
				}

				return fileSystem;
			}
		}

		/// <summary>
		/// Uploads new firmware to the digiCard Reader.
		/// </summary>
		/// <param name="filename">The filename.</param>
		/// <remarks>
		/// This method writes the firmware to the digiCard Reader.
		/// </remarks>
		public void UploadFirmware(string filename)
		{
			// Firstly check the file is firmware
			Files.DeviceFile file = new Files.DeviceFile(filename);

			// A file that is not an upgrade firmware file is skipped without error; a bad checksum
			// or a file not allowed for this reader throws from IsFirmwareFile instead.
			if (IsFirmwareFile(file))

				switch (FileSystem)
				{
					case FileSystem.Original:

						// Determine file type and size
						Files.Types fileType = file.Type;
						int fileSize = file.Length;

						// Determine if the file is an upgrade file
						bool upgrade = false;
						// A 170 at offset 4 of the device file header marks a file that carries a
						// 64 byte bootloader in front of the firmware.
						if (file.Firmware.GetDeviceFileHeader()[4] == 170)
							upgrade = true;

						// Send file to the digiCard Reader
						using (FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
						{
							// If file is an upgrade file, adjust the size and move past the bootloader file
							if (fileType == Files.Types.UpgradeFirmware && upgrade == true)
							{
								// The upgrade image follows the 64 byte bootloader, so both the
								// announced size and the start position skip it; for a 65600 byte
								// file, 65536 bytes are sent from offset 64.
								fileSize = fileSize - 64;
								fs.Position = 64;
							}

							// Create a new file in the digiCard Reader of correct type and length
							connection.ExecuteCommand(Protocol.OriginalFileCreate(fileType, fileSize, file.GetDeviceFileHeader()));

							// Upload the file
							UploadFileOriginalFileSystem(fs);
						}
						break;

					case FileSystem.SD:
						UploadFirmwareSDFileSystem(filename);
						break;
				}
		}

		/// <summary>
		/// Uploads new languages to the digiCard Reader.
		/// </summary>
		/// <param name="filename">The filename.</param>
		/// <remarks>
		/// This method writes the languages to the digiCard Reader.
		/// </remarks>
		public void UploadLanguages(string filename)
		{
			// Firstly check the file is firmware
			Files.DeviceFile file = new Files.DeviceFile(filename);

			if (IsFirmwareFile(file))
			{
				// Send file to the digiCard Reader
				using (FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
				{
					// Get the version numbers
					fs.Position = 0x00010000;

					// Read 16 byte header
					byte[] header = new byte[16];
					fs.Read(header, 0, 16);

					// Get the version numbers from the header
					byte version = Convert.ToByte(System.ByteArray.ToIA5String(header, 10, 1));
					byte revision = Convert.ToByte(System.ByteArray.ToIA5String(header, 12, 2));

					// Upload languages from 64KB into the file
					fs.Position = 0x00010000;
					UploadFileOriginalFileSystem(fs);

					// Activate the languages by versions
					connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.LanguagesVersion, new byte[]{version, revision, 32}));

					// Invalidate languages version number
					languagesVersion = null;
				}
			}
		}

		private bool IsFirmwareFile(Files.DeviceFile file)
		{
			// Returns false for any other file type, so callers upload nothing; for upgrade
			// firmware it throws rather than return false when the file fails its checks.
			if (file.Type == Files.Types.UpgradeFirmware)
			{
				Files.Firmware firmware = file.Firmware;

				if (firmware.IsChecksumCorrect() == false)
					throw new FirmwareFileException(Properties.Resources.FirmwareFileNotRecognised);

				// Must be current or newer than current firmware
				if (firmware.IsUpgradeAllowed(Identity.SerialNumber) == false)
					throw new FirmwareFileException(Properties.Resources.FirmwareFileDeviceMismatch);

				return true;
			}
			else
				return false;
		}

		private void UploadFileOriginalFileSystem(FileStream fs)
		{
			// Raise progress event but no update
			int minimum = 0;
			// The window is 256 blocks of 0x100 bytes, numbered 0 to 0xFF, so at most 65536 bytes
			// go up in one call and progress is reported as the block number against 255.
			int maximum = 0xFF;   // 255 x 256 = 65280
			OnFileProgress(new FileProgressEventArgs(minimum, maximum, 0));

			// Open a binary reader for the file
			BinaryReader reader = new BinaryReader(fs);

			// Send file in 100h blocks to the digiCard Reader
			int length = 0;
			// Block numbers are a byte; the loop stops after block 0xFF is sent, so anything past
			// 65536 bytes in the stream is never read.
			byte number = 0;

			do
			{
				// Read the next block from the file
				byte[] block = new byte[0x00000100];
				// Read may return fewer than 0x100 bytes only on the last block; a zero return
				// means end of file and ends the loop.
				length = reader.Read(block, 0, 0x00000100);

				// Check if reached end of file
				if (length == 0)

					// Raise progress event so 100%
					OnFileProgress(new FileProgressEventArgs(minimum, maximum, maximum));

				else
				{
					// Resize the last block
					Array.Resize<byte>(ref block, length);

					// Upload the block
					connection.ExecuteCommand(Protocol.OriginalFileWrite(0, number, block));

					// Check if reached end of window
					if (number == (byte)0xFF)
					{
						// Raise progress event so 100%
						OnFileProgress(new FileProgressEventArgs(minimum, maximum, maximum));
						break;
					}
					else
					{
						// Raise progress event
						++number;
						OnFileProgress(new FileProgressEventArgs(minimum, maximum, number));
					}
				}
			} while (length > 0);

			// Close file
			reader.Close();
		}

		private void UploadFirmwareSDFileSystem(string filename)
		{
			// Send file to the digiCard Reader
			using (FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				// Raise progress event but no update
				int minimum = 0;
				// SD progress is in bytes of the file, so the file length is the maximum and the
				// stream position is the value after each block.
				int maximum = (int)fs.Length;
				OnFileProgress(new FileProgressEventArgs(minimum, maximum, 0));
				
				// Open a binary reader for the file
				BinaryReader reader = new BinaryReader(fs);

				// Send file in 516 byte blocks to the digiCard Reader
				int length = 0;
				// Only the first SD block gets the long timeout, since that is when the reader may
				// format the SD card.
				bool dataFirstBlock = true;

				do
				{
					// Read the next block from the file
					byte[] block = new byte[516];
					length = reader.Read(block, 0, block.Length);

					// Check if reached end of file
					if (length == 0)

						// Raise progress event so 100%
						OnFileProgress(new FileProgressEventArgs(minimum, maximum, maximum));

					else
					{
						// Time to format the SD card can be long so increase timeout
						if (dataFirstBlock)
							connection.RequestTimeout = 20;

						// Upload the block
						try
						{
							connection.ExecuteCommand(Protocol.WriteFirmware(block));
						}
						catch (AcknowledgeTimeoutException)
						{
							// Formatting SD card :-(
							// Revert the timeout and execute command a second time
							connection.RequestTimeout = connection.DefaultRequestTimeout;
							connection.ExecuteCommand(Protocol.WriteFirmware(block));
						}

						// Revert the timeout
						connection.RequestTimeout = connection.DefaultRequestTimeout;

						dataFirstBlock = false;

						// Raise progress event
						OnFileProgress(new FileProgressEventArgs(minimum, maximum, (int)fs.Position));
					}
				} while (length > 0);

				// Close file
				reader.Close();
			}
		}

		/// <summary>
		/// Instructs a digiCard Reader to reboot itself.
		/// </summary>
		/// <remarks>
		/// This method can be used when doing firmware upgrades for which the boot code must be run.
		/// No response is sent.
		/// </remarks>
		public void Reboot()
		{
			// After reboot the reader drops off the bus and sends no reply, so the connection is
			// closed here.
			connection.ExecuteCommand(Protocol.Reboot());

			// Because Windows cant actually enumerate anything, no response can be expected!
			connection.Disconnect();
		}

		/// <summary>
		/// Instructs the digiCard Reader to perform a self test.
		/// </summary>
		/// <returns>
		/// <c>NotSupported</c> if the digiCard Reader does not have Wi-Fi connectivity.
		/// </returns>
		/// <remarks>
		/// This method sends the specified self test command to the digiCard Reader.
		/// </remarks>
		public SelfTestResult PerformSelfTest(SelfTest test, out Exception exception)
		{
			// The timeout is set to 30 even when the test is not run; only the Wi-Fi branch puts
			// it back to the default.
			connection.RequestTimeout = 30;

			// Only Wi-Fi readers run self tests; others get NotSupported with no exception.
			if (Identity.Connectivity != ConnectivityTypes.WiFi)
			{
				exception = null;
				return SelfTestResult.NotSupported;
			}
			else
			{
				try
				{
					connection.ExecuteCommand(Protocol.SelfTest(test));
					exception = null;
					return SelfTestResult.Success;
				}
				catch (Exception ex)
				{
					exception = ex;
					return SelfTestResult.Failed;
				}
				finally
				{
					connection.RequestTimeout = connection.DefaultRequestTimeout;
				}
			}
		}

		public SelfTestResult PerformSelfTest(SelfTest test)
		{
			Exception exception;
			return PerformSelfTest(test, out exception);
		}

		public CompanyCardId CompanyCardId
		{
			get
			{
				if (companyCardId == null)
				{
					byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.CompanyCardIdentification));
					companyCardId = new CompanyCardId(response);
				}

				return companyCardId;
			}
			set
			{
				// The reader is written before the cache is replaced, so a failed write leaves the
				// old value.
				connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.CompanyCardIdentification, value.ToBytes()));
				companyCardId = value;
			}
		}

		/// <summary>
		/// Gets and sets the ServerConfiguration object
		/// </summary>
		public ServerConfiguration ServerConfiguration
		{
			get
			{
				if (serverConfiguration == null)
				{
					byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.ServerConfiguration));
					serverConfiguration = new ServerConfiguration(response);
				}

				return serverConfiguration;
			}
			set
			{
				// Configuration item 64 is written before the cached server configuration is
				// replaced.
				connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.ServerConfiguration, value.ToBytes()));
				serverConfiguration = value;
			}
		}

		/// <summary>
		/// Gets and sets the WiFiConnection object
		/// </summary>
		public WiFiConnection WiFiConnection
		{
			get
			{
				if (wifiConnection == null)
				{
					byte[] response = connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.Wifi));
					wifiConnection = new WiFiConnection(response);
				}

				return wifiConnection;
			}
			set
			{
				// Configuration item 80 is written before the cached Wi-Fi settings are replaced.
				connection.ExecuteCommand(Protocol.ConfigWrite(Protocol.ConfigSections.Wifi, value.ToBytes()));
				wifiConnection = value;
			}
		}

		/// <summary>
		/// Instructs the digiCard Reader to perform a Wi-Fi scan.
		/// </summary>
		/// <value>The available WiFp networks.</value>
		/// <remarks>
		/// This method commands the digiCard Reader to perform a Wi-Fi scan and acquire a list of
		/// available networks.
		/// </remarks>
		public WiFiScanInfoCollection WiFiScan()
		{
			WiFiScanInfoCollection wifiNetworks = new WiFiScanInfoCollection();

			// Scan takes renewed scans can take some time
			connection.RequestTimeout = 600;
			byte[] response = connection.ExecuteCommand(Protocol.WiFiScan());
			connection.RequestTimeout = connection.DefaultRequestTimeout;

			// The response is ASCII text with one network per CRLF line; empty lines are dropped.
			string[] networks = Encoding.ASCII.GetString(response, 0, response.Length).Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
			foreach (string network in networks)
			{
				try
				{
					// Fields 1 and 3 are parsed as bytes and field 4, without quotes, is the name;
					// a line with too few fields or non-numeric values is skipped.
					string[] properties = network.Split(',');
					wifiNetworks.Add(new WiFiScanInfo(Convert.ToByte(properties[1]), Convert.ToByte(properties[3]), properties[4].Replace("\"", "")));
				}
				catch
				{
					// Bad network info
				}
			}

			return wifiNetworks;
		}

		/// <summary>
		/// Gets me the presence of a Smartcard
		/// </summary>
		/// <returns><b>true</b> if a card is inserted.</returns>
		/// <remarks>
		/// Gets the answer of a digiCard to the question 'Is a smartcard inserted?'.
		/// </remarks>
		public bool IsCardInserted()
		{
			// Check connection open
			if (connection == null)
				throw new ConnectionClosedException();

			// Query card presence
			return (bool)(System.Bit)connection.ExecuteCommand(Protocol.IsCardInserted())[0];
		}

		/// <summary>
		/// Gets the Answer To Reset of any smartcards.
		/// </summary>
		/// <value>The ATR from the smartcard.</value>
		/// <remarks>
		/// This property gets the ATR from any inserted smartcard.
		/// </remarks>
		public byte[] GetATR()
		{
			// A missing card throws CardRemovedException before any card command or timeout
			// change.
			if (!IsCardInserted())
				throw new CardRemovedException();

			try
			{
				// Card commands get a timeout of 15; the finally block restores the default
				// however the call ends.
				connection.RequestTimeout = 15;

				TachographCard tachoCard = new TachographCard(connection);

				return tachoCard.ATR();
			}
			finally
			{
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}

		/// <summary>
		/// Gets the type of the inserted Tachograph Card.
		/// </summary>
		/// <value>The type of Tachograph Card inserted, or an unknown type otherwise.</value>
		/// <remarks>
		/// This method can be used to determine the type of Tachograph Card inserted
		/// so that the user can be asked for their PIN or whether they are allowed to
		/// download a Company or Controller Card.
		/// </remarks>
		/// <seealso cref="EquipmentType"/>
		public EquipmentType GetTachographCardType()
		{
			if (!IsCardInserted())
				throw new CardRemovedException();

			try
			{
				connection.RequestTimeout = 15;

				TachographCard tachoCard = new TachographCard(connection);

				// Read answer-to-reset
				tachoCard.ATR();

				// Select Tachograph directory, fail if not a Tachograph Card
				if (tachoCard.SelectDFTachograph_G1() == false)
					throw new CardReadingException(Properties.Resources.NotTachographCard);

				return tachoCard.GetTachographCardType();
			}
			catch
			{
				// If theres an issue with the card, return an unknown type
				return (EquipmentType)0xFF;
			}
			finally
			{
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}

		/// <summary>
		/// Gets Tachograph Card contents from the inserted Tachograph Card
		/// </summary>
		/// <returns>The Tachograph Card contents.</returns>
		/// <remarks>
		/// This method can be used to read the contents of an Tachograph Card.
		/// </remarks>
		/// <seealso cref="DriverCard"/>
		/// <seealso cref="WorkshopCard"/>
		/// <seealso cref="ControlCard"/>
		/// <seealso cref="CompanyCard"/>
		public byte[] GetTachographCardContents()
		{
			EquipmentType cardType;
			return GetTachographCardContents(out cardType);
		}

		/// <summary>
		/// Gets Tachograph Card contents from the inserted Tachograph Card
		/// </summary>
		/// <returns>The Tachograph Card contents.</returns>
		/// <remarks>
		/// This method can be used to read the contents of an Tachograph Card.
		/// </remarks>
		/// <seealso cref="DriverCard"/>
		/// <seealso cref="WorkshopCard"/>
		/// <seealso cref="ControlCard"/>
		/// <seealso cref="CompanyCard"/>
		public byte[] GetTachographCardContents(out EquipmentType cardType)
		{
			if (!IsCardInserted())
				throw new CardRemovedException();

			try
			{
				// A fresh progress object is made for each read; the finally block clears it so
				// that DataReceived from an old TachographCard does not update a later read.
				cardReaderProgress = new CardReadProgressEventArgs(Properties.Resources.CardReading, 0, 0, 0);
				OnCardReadProgress(cardReaderProgress);

				connection.RequestTimeout = 15;

				System.ByteArray sourceData = new System.ByteArray(0);
				TachographCard tachoCard = new TachographCard(connection);
				tachoCard.DataReceived += new DataEventHandler(tachoCard_DataReceived);

				// Read answer-to-reset
				tachoCard.ATR();

				// Read EF_ICC
				// This will not be present in an Tachograph Card..
				sourceData.Append(tachoCard.GetICC());

				// Read EF_IC;
				sourceData.Append(tachoCard.GetIC());

				// Select Tachograph directory, fail if not a Tachograph Card
				if (tachoCard.SelectDFTachograph_G1() == false)
					throw new CardReadingException(Properties.Resources.NotTachographCard);

				// Called to establish the card type is one we support
				cardType = tachoCard.GetTachographCardType();

				switch (cardType)
				{
					case EquipmentType.DriverCard:
						cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCard, Properties.Resources.CardTypeDriverCard);
						OnCardReadProgress(cardReaderProgress);
						sourceData.Append(GetDriverCardContents(tachoCard));
						return sourceData.ToBytes();

					case EquipmentType.WorkshopCard:
						cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCard, Properties.Resources.CardTypeWorkshopCard);
						OnCardReadProgress(cardReaderProgress);
						sourceData.Append(GetWorkshopCardContents(tachoCard));
						return sourceData.ToBytes();

					case EquipmentType.ControlCard:
						cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCard, Properties.Resources.CardTypeControlCard);
						OnCardReadProgress(cardReaderProgress);
						sourceData.Append(GetControlCardContents(tachoCard));
						return sourceData.ToBytes();

					case EquipmentType.CompanyCard:
						cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCard, Properties.Resources.CardTypeCompanyCard);
						OnCardReadProgress(cardReaderProgress);
						sourceData.Append(GetCompanyCardContents(tachoCard));
						return sourceData.ToBytes();

					default:
						throw new SmartCardException(Properties.Resources.CardReadNotSupported);
				}
			}
			finally
			{
				// Progress is dropped and the timeout restored even when the read fails or the
				// card is removed mid-read.
				cardReaderProgress = null;
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}

		private byte[] GetDriverCardContents(TachographCard tachoCard)
		{
			System.ByteArray dataG1 = new System.ByteArray(0);
			System.ByteArray dataG2 = new System.ByteArray(0);
			System.ByteArray dataG2v2 = new System.ByteArray(0);
			DriverCard driverCard = new DriverCard(tachoCard);

			// Read EF_Application_Identification
			dataG1.Append(driverCard.GetEFApplicationIdentification_G1());

			// Select Tachograph G2 directory, continue if not a Smart Tachograph
			if (tachoCard.SelectDFTachograph_G2())
			{
				// This appears to be a Smart Tachograph so read Gen2 EFs
				dataG2.Append(driverCard.GetEFCardSignCertificate_G2());
				dataG2.Append(driverCard.GetEFCACertificate_G2());
				dataG2.Append(driverCard.GetEFLinkCertificate_G2());
				dataG2.Append(driverCard.GetEFApplicationIdentification_G2());

				// Switch on card structure version
				switch (driverCard.ApplicationIdentification_G2.cardStructureVersion)
				{
					case "0101":
						dataG2v2.Append(driverCard.GetEFApplicationIdentification_G2v2());
						break;

					default:
						break;
				}

				// Select Tachograph G1 directory
				tachoCard.SelectDFTachograph_G1();
			}

			// The card size is only known once the application identification has been read, so
			// the maximum is set here and earlier reads do not count towards it.
			cardReaderProgress.Maximum = driverCard.CardSize;
			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Certificate
			dataG1.Append(driverCard.GetEFCardCertificate_G1());
			// The value is reset from the collected lengths after each file, overwriting what the
			// DataReceived handler has added in between, so the bar cannot run past the real
			// amount read.
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_CA_Certificate
			dataG1.Append(driverCard.GetEFCACertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Identification
			dataG1.Append(driverCard.GetEFIdentification_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;
			// The status shows the holder's name only after EF_Identification has been read, since
			// the name comes from that file.
			cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCardName, Properties.Resources.CardTypeDriverCard, driverCard.Identification.cardHolderFirstNames.TrimEnd() + " " + driverCard.Identification.cardHolderSurname.TrimEnd());

			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Download
			dataG1.Append(driverCard.GetEFCardDownload_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Card_Driving_Licence_Info
			dataG1.Append(driverCard.GetEFDrivingLicenceInfo_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Events_Data
			dataG1.Append(driverCard.GetEFEventsData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Faults_Data
			dataG1.Append(driverCard.GetEFFaultsData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Driver_Activity_Data
			dataG1.Append(driverCard.GetEFDriverActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Vehicles_Used
			dataG1.Append(driverCard.GetEFVehiclesUsed_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Places
			dataG1.Append(driverCard.GetEFPlaces_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Current_Usage
			dataG1.Append(driverCard.GetEFCurrentUsage_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Control_Activity_Data
			dataG1.Append(driverCard.GetEFControlActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Specific_Conditions
			dataG1.Append(driverCard.GetEFSpecificConditions_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// If Tachograph Card is Gen2..
			if (tachoCard.SelectDFTachograph_G2())
			{
				// Read EF_G2_Identification
				dataG2.Append(driverCard.GetEFIdentification_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Card_Download
				dataG2.Append(driverCard.GetEFCardDownload_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Card_Driving_Licence_Info
				dataG2.Append(driverCard.GetEFDrivingLicenceInfo_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Events_Data
				dataG2.Append(driverCard.GetEFEventsData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Faults_Data
				dataG2.Append(driverCard.GetEFFaultsData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_Driver_Activity_Data
				dataG2.Append(driverCard.GetEFDriverActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Vehicles_Used
				dataG2.Append(driverCard.GetEFVehiclesUsed_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Places
				dataG2.Append(driverCard.GetEFPlaces_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Current_Usage
				dataG2.Append(driverCard.GetEFCurrentUsage_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Control_Activity_Data
				dataG2.Append(driverCard.GetEFControlActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Specific_Conditions
				dataG2.Append(driverCard.GetEFSpecificConditions_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_Vehicle_Units_Used
				dataG2.Append(driverCard.GetEFVehicleUnitsUsed_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Read EF_G2_GNSS_Places
				dataG2.Append(driverCard.GetEFGNSSPlaces_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;

				// Switch on card structure version
				switch (driverCard.ApplicationIdentification_G2.cardStructureVersion)
				{
					case "0101":

						// Read EF_Places_Authentication
						dataG2v2.Append(driverCard.GetEFPlacesAuthentication());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_GNSS_Places_Authentication
						dataG2v2.Append(driverCard.GetEFGNSSPlacesAuthentication());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Border_Crossing
						dataG2v2.Append(driverCard.GetEFBorderCrossing());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Load_Unload
						dataG2v2.Append(driverCard.GetEFLoadUnloadOperations());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Load_Type_Entries
						dataG2v2.Append(driverCard.GetEFLoadTypeEntries());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;
						break;

					default:
						break;
				}
			}

			// Return one file
			return System.ByteArray.Concat(dataG1.ToBytes(), dataG2.ToBytes(), dataG2v2.ToBytes());
		}

		private byte[] GetWorkshopCardContents(TachographCard tachoCard)
		{
			System.ByteArray dataG1 = new System.ByteArray(0);
			System.ByteArray dataG2 = new System.ByteArray(0);
			System.ByteArray dataG2v2 = new System.ByteArray(0);
			WorkshopCard workshopCard = new WorkshopCard(tachoCard);

			// Read EF_Application_Identification
			dataG1.Append(workshopCard.GetEFApplicationIdentification_G1());

			// Select Tachograph G2 directory, continue if not a Smart Tachograph
			if (tachoCard.SelectDFTachograph_G2())
			{
				// This appears to be a Smart Tachograph so read Gen2 EFs
				dataG2.Append(workshopCard.GetEFCardSignCertificate_G2());
				dataG2.Append(workshopCard.GetEFCACertificate_G2());
				dataG2.Append(workshopCard.GetEFLinkCertificate_G2());
				dataG2.Append(workshopCard.GetEFApplicationIdentification_G2());

				// Switch on card structure version
				switch (workshopCard.ApplicationIdentification_G2.cardStructureVersion)
				{
					case "0101":
						dataG2v2.Append(workshopCard.GetEFApplicationIdentification_G2v2());
						break;
					default:
						break;
				}

				// Select Tachograph G1 directory
				tachoCard.SelectDFTachograph_G1();
			}

			cardReaderProgress.Maximum = workshopCard.CardSize;
			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Certificate
			dataG1.Append(workshopCard.GetEFCardCertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_CA_Certificate
			dataG1.Append(workshopCard.GetEFCACertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Identification
			dataG1.Append(workshopCard.GetEFIdentification_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;
			cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCardName, Properties.Resources.CardTypeWorkshopCard, workshopCard.Identification.cardHolderFirstNames.TrimEnd() + " " + workshopCard.Identification.cardHolderSurname.TrimEnd());

			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Download
			dataG1.Append(workshopCard.GetEFCardDownload_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Calibration
			dataG1.Append(workshopCard.GetEFCalibration_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Events_Data
			dataG1.Append(workshopCard.GetEFEventsData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Faults_Data
			dataG1.Append(workshopCard.GetEFFaultsData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Driver_Activity_Data
			dataG1.Append(workshopCard.GetEFDriverActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Vehicles_Used
			dataG1.Append(workshopCard.GetEFVehiclesUsed_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Places
			dataG1.Append(workshopCard.GetEFPlaces_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Current_Usage
			dataG1.Append(workshopCard.GetEFCurrentUsage_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Control_Activity_Data
			dataG1.Append(workshopCard.GetEFControlActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// Read EF_Specific_Conditions
			dataG1.Append(workshopCard.GetEFSpecificConditions_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

			// If Tachograph Card is Gen2..
			if (tachoCard.SelectDFTachograph_G2())
			{
				// Read EF_G2_Identification
				dataG2.Append(workshopCard.GetEFIdentification_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Card_Download
				dataG2.Append(workshopCard.GetEFCardDownload_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Calibration
				dataG2.Append(workshopCard.GetEFCalibration_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Events_Data
				dataG2.Append(workshopCard.GetEFEventsData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Faults_Data
				dataG2.Append(workshopCard.GetEFFaultsData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_Driver_Activity_Data
				dataG2.Append(workshopCard.GetEFDriverActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Vehicles_Used
				dataG2.Append(workshopCard.GetEFVehiclesUsed_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Places
				dataG2.Append(workshopCard.GetEFPlaces_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Current_Usage
				dataG2.Append(workshopCard.GetEFCurrentUsage_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Control_Activity_Data
				dataG2.Append(workshopCard.GetEFControlActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Specific_Conditions
				dataG2.Append(workshopCard.GetEFSpecificConditions_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_Vehicle_Units_Used
				dataG2.Append(workshopCard.GetEFVehicleUnitsUsed_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Read EF_G2_GNSS_Places
				dataG2.Append(workshopCard.GetEFGNSSPlaces_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

				// Switch on card structure version
				switch (workshopCard.ApplicationIdentification_G2.cardStructureVersion)
				{
					case "0101":

						// Read EF_Places_Authentication
						dataG2v2.Append(workshopCard.GetEFPlacesAuthentication());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_GNSS_Places_Authentication
						dataG2v2.Append(workshopCard.GetEFGNSSPlacesAuthentication());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Border_Crossing
						dataG2v2.Append(workshopCard.GetEFBorderCrossing());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Load_Unload
						dataG2v2.Append(workshopCard.GetEFLoadUnloadOperations());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Load_Type_Entries
						dataG2v2.Append(workshopCard.GetEFLoadTypeEntries());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;

						// Read EF_Calibration_Additional_Data
						dataG2v2.Append(workshopCard.GetEFCalibrationAdditionalData());
						cardReaderProgress.Value = dataG1.Length + dataG2.Length + dataG2v2.Length;
						break;

					default:
						break;
				}
			}

			// Return one file
			return System.ByteArray.Concat(dataG1.ToBytes(), dataG2.ToBytes(), dataG2v2.ToBytes());
		}

		private byte[] GetControlCardContents(TachographCard tachoCard)
		{
			System.ByteArray dataG1 = new System.ByteArray(0);
			System.ByteArray dataG2 = new System.ByteArray(0);

			ControlCard controlCard = new ControlCard(tachoCard);

			// Read EF_Application_Identification
			dataG1.Append(controlCard.GetEFApplicationIdentification_G1());

			// Select Tachograph G2 directory, continue if not a Smart Tachograph
			if (tachoCard.SelectDFTachograph_G2())
			{
				// This appears to be a Smart Tachograph so read Gen2 EFs
				dataG2.Append(controlCard.GetEFCACertificate_G2());
				dataG2.Append(controlCard.GetEFLinkCertificate_G2());
				dataG2.Append(controlCard.GetEFApplicationIdentification_G2());

				// Select Tachograph G1 directory
				tachoCard.SelectDFTachograph_G1();
			}

			cardReaderProgress.Maximum = controlCard.CardSize;
			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Certificate
			dataG1.Append(controlCard.GetEFCardCertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_CA_Certificate
			dataG1.Append(controlCard.GetEFCACertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Controller_Activity_Data
			dataG1.Append(controlCard.GetEFControllerActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// If Tachograph Card is Gen2..
			if (tachoCard.SelectDFTachograph_G2())
			{
				// Read EF_G2_Identification
				dataG2.Append(controlCard.GetEFIdentification_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;
				// A control card's holder name is shown only after the G2 identification is read,
				// so a Gen1 control card never gets a name in the status.
				cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCardName,
					Properties.Resources.CardTypeControlCard,
					controlCard.Identification.cardHolderFirstNames.TrimEnd() + " " + controlCard.Identification.cardHolderSurname.TrimEnd());

				OnCardReadProgress(cardReaderProgress);

				// Read EF_G2_Controller_Activity_Data
				dataG2.Append(controlCard.GetEFControllerActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;
			}

			// Return two files
			return System.ByteArray.Concat(dataG1.ToBytes(), dataG2.ToBytes());
		}

		private byte[] GetCompanyCardContents(TachographCard tachoCard)
		{
			System.ByteArray dataG1 = new System.ByteArray(0);
			System.ByteArray dataG2 = new System.ByteArray(0);

			CompanyCard companyCard = new CompanyCard(tachoCard);

			// Read EF_Application_Identification
			dataG1.Append(companyCard.GetEFApplicationIdentification_G1());

			// Select Tachograph G2 directory, continue if not a Smart Tachograph
			if (tachoCard.SelectDFTachograph_G2())
			{
				// This appears to be a Smart Tachograph so read Gen2 EFs
				dataG2.Append(companyCard.GetEFCACertificate_G2());
				dataG2.Append(companyCard.GetEFLinkCertificate_G2());
				dataG2.Append(companyCard.GetEFApplicationIdentification_G2());

				// Select Tachograph G1 directory
				tachoCard.SelectDFTachograph_G1();
			}

			cardReaderProgress.Maximum = companyCard.CardSize;
			OnCardReadProgress(cardReaderProgress);

			// Read EF_Card_Certificate
			dataG1.Append(companyCard.GetEFCardCertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_CA_Certificate
			dataG1.Append(companyCard.GetEFCACertificate_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// Read EF_Company_Activity_Data
			dataG1.Append(companyCard.GetEFCompanyActivityData_G1());
			cardReaderProgress.Value = dataG1.Length + dataG2.Length;

			// If Tachograph Card is Gen2..
			if (tachoCard.SelectDFTachograph_G2())
			{
				// Read EF_G2_Identification
				dataG2.Append(companyCard.GetEFIdentification_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;
				// A company card shows the company name, and again only when the G2 identification
				// has been read.
				cardReaderProgress.Status = string.Format(Properties.Resources.CardReadingCardName,
					Properties.Resources.CardTypeCompanyCard,
					companyCard.Identification.companyName.TrimEnd());
				OnCardReadProgress(cardReaderProgress);

				// Read EF_G2_Company_Activity_Data
				dataG2.Append(companyCard.GetEFCompanyActivityData_G2());
				cardReaderProgress.Value = dataG1.Length + dataG2.Length;
			}

			// Return two files
			return System.ByteArray.Concat(dataG1.ToBytes(), dataG2.ToBytes());
		}
		
		public void WriteTachographCardDownloadDate()
		{
			// The current UTC time is converted to TimeReal before being written to the card.
			System.TimeReal tr = (System.TimeReal)DateTime.UtcNow;
			writeTachographCardDownloadDate(tr);
		}
		
		private void writeTachographCardDownloadDate(System.TimeReal downloadDate)
		{
			if (!IsCardInserted())
				throw new CardRemovedException();

			try
			{
				bool written = false;
				connection.RequestTimeout = 15;

				TachographCard tachoCard = new TachographCard(connection);
				
				// Read answer-to-reset
				tachoCard.ATR();

				// Select Tachograph directory, fail if not a Tachograph Card
				if (tachoCard.SelectDFTachograph_G1() && tachoCard.GetTachographCardType() == EquipmentType.DriverCard)
				{
					DriverCard driverCard = new DriverCard(tachoCard);
					driverCard.WriteEFCardDownload(System.ByteArray.FromTimeReal(downloadDate));
					written = true;
				}
				if (tachoCard.SelectDFTachograph_G2() && tachoCard.GetTachographCardType() == EquipmentType.DriverCard)
				{
					DriverCard driverCard = new DriverCard(tachoCard);
					driverCard.WriteEFCardDownload(System.ByteArray.FromTimeReal(downloadDate));
					written = true;
				}
				
				// Not a driver card in either directory, so nothing was written and the caller is
				// told writing is not supported.
				if (!written)
					throw new SmartCardException(Properties.Resources.CardWriteNotSupported);
				
			}
			finally
			{
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}
		
		/// <summary>
		/// Resets the number of Calibrations since download field in a workshop card to 0
		/// </summary>
		public void ResetNoOfCalibrationsSinceDownload()
		{
			// Zero is written as an unsigned 16 bit value into the workshop card's download file.
			resetNoOfCalibrationsSinceDownload(0);
		}
		
		private void resetNoOfCalibrationsSinceDownload(ushort value)
		{
			if (!IsCardInserted())
				throw new CardRemovedException();

			try
			{
				bool written = false;
				connection.RequestTimeout = 15;

				TachographCard tachoCard = new TachographCard(connection);
				
				// Read answer-to-reset
				tachoCard.ATR();

				// Select Tachograph directory, fail if not a Tachograph Card
				if (tachoCard.SelectDFTachograph_G1() && tachoCard.GetTachographCardType() == EquipmentType.WorkshopCard)
				{
					WorkshopCard workshopCard = new WorkshopCard(tachoCard);
					workshopCard.WriteEFCardDownload(System.ByteArray.FromUInt16(value));
					written = true;
				}
				if (tachoCard.SelectDFTachograph_G2() && tachoCard.GetTachographCardType() == EquipmentType.WorkshopCard)
				{
					WorkshopCard workshopCard = new WorkshopCard(tachoCard);
					workshopCard.WriteEFCardDownload(System.ByteArray.FromUInt16(value));
					written = true;
				}
				
				if (!written)
					throw new SmartCardException(Properties.Resources.CardWriteNotSupported);
				
			}
			finally
			{
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}

		/// <summary>
		/// Transmit an APDU to the smartcard
		/// </summary>
		public byte[] Transmit(byte[] command)
		{
			// Check connection open
			if (connection == null)
				throw new ConnectionClosedException();

			try
			{
				connection.RequestTimeout = 15;

				// Send the command back to digiCard to execute against the smartcard
				return connection.ExecuteCommand(Protocol.CardCommand(command));
			}
			finally
			{
				connection.RequestTimeout = connection.DefaultRequestTimeout;
			}
		}

		/// <summary>
		/// Gets the battery level of a battery powered digiCard Reader.
		/// </summary>
		/// <value>The digiCard Reader approximate battery level as a percentage, from 0% up to 100% in 12.5% steps.</value>
		public int BatteryLevel()
		{
			// Get command response data
			byte[] responseData = connection.ExecuteCommand(Protocol.BatteryLevel());

			// Allow for responses containing 9 steps and above :)
			double value = Math.Min(8, (int)responseData[0]);

			// There are 8 steps, thus..
			return (int)((value * 100) / 8);
		}

		/// <summary>
		/// Sets the color of the LED on a digiCard Reader.
		/// </summary>
		/// <param name="color">The color of the LED.</param>
		/// <remarks>
		/// This method sets the color of the LED on the digiCard Reader.
		/// </remarks>
		public void LEDColor(LEDColor color)
		{
			// Check connection open
			if (connection == null && color != digiDevice.LEDColor.Off)
				throw new ConnectionClosedException();

			if (CardReaderType == digiDevice.CardReaderType.digicard)
			{
				// Errors while switching the LED off are swallowed; any other colour rethrows
				// them.
				try
				{
					connection.ExecuteCommand(Protocol.LEDColor(color));
				}
				catch (Exception)
				{
					// Ignore response exceptions if resetting the LED
					if (color != digiDevice.LEDColor.Off)
						throw;
				}
			}
		}

		/// <summary>
		/// Sets the color of the LED on a digiCard Reader to another color for a specified interval for the amount of times specified.
		/// </summary>
		/// <param name="color">The color of the LED to flash to.</param>
		/// <param name="interval">The flash length (in milliseconds).</param>
		/// <param name="count">The amount of times to flash the specified color.</param>
		/// <remarks>
		/// This method sets a LED color.
		/// </remarks>
		public void LEDFlash(LEDColor color, int interval, int count)
		{
			LEDFlash(color, digiDevice.LEDColor.Off, interval, count);
		}

		/// <summary>
		/// Sets the color of the LED on a digiCard Reader to another color for a specified interval for the amount of times specified.
		/// </summary>
		/// <param name="color">The color of the LED to flash to.</param>
		/// <param name="alternate">The color of the LED to switch before flashing the LED to the first color.</param>
		/// <param name="interval">The flash length (in milliseconds).</param>
		/// <param name="count">The amount of times to flash alternate to color.</param>
		/// <remarks>
		/// This method sets a LED color.
		/// </remarks>
		public void LEDFlash(LEDColor color, LEDColor alternate, int interval, int count)
		{
			// Check connection open
			if (connection == null)
				throw new ConnectionClosedException();

			// A PC/SC reader has no LED command; reading the ATR and selecting the directory
			// stands in for the flash, and any failure, such as no card, is ignored.
			if (CardReaderType == digiDevice.CardReaderType.PCSC)
			{
				// SCR335 works on Smartcard answer to reset
				try
				{
					TachographCard tachoCard = new TachographCard(connection);

					// Read answer-to-reset (no card inserted then this throws)
					tachoCard.ATR();

					// Select Tachograph directory
					tachoCard.SelectDFTachograph_G1();
				}
				catch
				{
				}
			}
			else
			{
				// The timer callback needs its own timer to stop itself, so the variable is
				// declared before it is assigned.
				Timer timer = null;
				int counter = 0;

				timer = new Timer(delegate(Object state)
				{
					try
					{
						// Even ticks show the colour and odd ticks the alternate, so each flash
						// takes two ticks and the timer stops after count * 2 ticks.
						if (counter % 2 == 0)
							LEDColor(color);
						else
							LEDColor(alternate);
					}
					catch
					{
						// Any exceptions just stop
					}

					// When the time is up, kill the timer
					if (++counter == count * 2)
						timer.Dispose();
				});

				// Start the timer going every interval then every interval until 'count' times have expired
				timer.Change(0, interval);
			}
		}

		/// <summary>
		/// Instructs the digiCard Reader to inform if support for Feature exists.
		/// </summary>
		/// <param name="feature">The features type wished to be determined of.</param>
		public bool IsFeatureSupported(Feature feature)
		{
			// Only digiCard readers can have these features, and each depends on the reported
			// device type; unlisted features are unsupported.
			switch (feature)
			{
				case Feature.FirmwareUpgradeable:
					return (CardReaderType == digiDevice.CardReaderType.digicard
						&& (Identity.DeviceType == DeviceTypes.digifob
						|| Identity.DeviceType == DeviceTypes.digicard2
						|| Identity.DeviceType == DeviceTypes.digicard4));

				case Feature.LanguageUpgradeable:
					return (CardReaderType == digiDevice.CardReaderType.digicard
						&& Identity.DeviceType == DeviceTypes.digifob);

				case Feature.IsBatteryPowered:
					return (CardReaderType == digiDevice.CardReaderType.digicard
						&& Identity.DeviceType == DeviceTypes.digifob);

				case Feature.IsMultilingual:
					return (CardReaderType == digiDevice.CardReaderType.digicard
						&& Identity.DeviceType == DeviceTypes.digifob);

				default:
					return false;
			}
		}
	}
}
