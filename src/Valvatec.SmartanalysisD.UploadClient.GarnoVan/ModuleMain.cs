/*
 * Drives a smartcard reader to download tachograph card files. StartSourceDevice attaches to the
 * first listed reader and subscribes to card insert and removal events. Each insertion runs Read,
 * which connects and builds a master file; when a destination path is set, that file is then
 * written out as XML. Single files are reached through CardSelectFileByFileID and CardReadBinary,
 * which send APDUs and read at most 255 bytes per command. Before every select,
 * mExistingCardGeneration decides which application directory must be active, and GetFileType or
 * CardGeneration sets it after connecting. The enums, structures and delegates further down
 * describe reader settings and events.
 */
using Valvatec.DigitalTachograph.Entities;
using Valvatec.Core.Shared;
using System;
using System.Collections.Generic;
using System.IO;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	public class SmartcardReader : SourceDevice, IDisposable
	{
		/// <summary>
		/// The constructor is private, so this field is the only instance and all reader state is
		/// shared through it.
		/// </summary>
		public static readonly SmartcardReader Singleton = new SmartcardReader();

		private int mCardReadersCount;

		public int CardReaderCount { get { return mCardReadersCount; } }

		private string mDataDestinationRootPath;

		private CardBase iCard;

		/// <summary>
		/// Records which application directory was last selected. GetFileType and CardGeneration
		/// set it, Switch_Generation_DF_Files reads and changes it, and CardReadSignature uses it
		/// to choose its command.
		/// </summary>
		private GenerationEnum mExistingCardGeneration = GenerationEnum.NotInitialised;


		private SmartcardReader()
			: base()
		{
		}


		#region Public Methods
		// Starts the Source Device [ Start reading card information ]
		public override bool StartSourceDevice()
		{
			// The flag is cleared first, so a thrown exception leaves the device reported as not
			// started.
			mStarted = false;
			try
			{
				iCard = new CardNative();
				mCardReadersCount = iCard.CardReadersCount();
				if (mCardReadersCount > 0)
				{
					mStarted = true;
					iCard.OnCardInserted += InsertedEvent;
					iCard.OnCardRemoved += RemovedEvent;
					// Only the first listed reader is watched, and it is the same reader that Read
					// and WriteDownloadDate connect to.
					iCard.StartCardEvents(iCard.ListReaders()[0]);
					// A removal event is raised before the started event.
					OnDeviceRemoved(null);
				}
				else
				{
					mStarted = false;
					// With no readers this does nothing, because mStarted is already false.
					StopSourceDevice();
				}
			}
			catch (Exception ex)
			{
				OnDeviceException(new SourceDeviceExceptionEventArgs(ex));
			}

			if (mStarted)
			{
				OnDeviceStarted(null);
			}

			return mStarted;
		}


		// Stops the Source Device
		public override void StopSourceDevice()
		{
			if (mStarted)
			{
				iCard.OnCardInserted -= InsertedEvent;
				iCard.OnCardRemoved -= RemovedEvent;

				iCard.Disconnect(DISCONNECT.Reset);
				mCardReadersCount = 0;
				mStarted = false;
				OnDeviceStopped(null);
			}
		}

		// Reads a Smartcard Master File
		public override DigitalFile Read()
		{
			SmartcardMasterFile retFile = new SmartcardMasterFile();
			try
			{
				// Every read opens a new shared connection on the first reader. Any exception
				// makes Read return null and is reported through OnDeviceException rather than
				// thrown.
				iCard.Connect(iCard.ListReaders()[0], SHARE.Shared, PROTOCOL.T0orT1);
				iCard.GetAttribute(SCARD_ATTR_VALUE.ATR_STRING);
				retFile = (SmartcardMasterFile)retFile.ReadMasterFile(this);
			}
			catch (Exception ex)
			{
				retFile = null;
				OnDeviceException(new SourceDeviceExceptionEventArgs(ex));
			}

			return retFile;
		}

		// Reads an Elementary File
		public override bool ReadFile(ElementaryFile pAppFile)
		{
			// When the select fails, the file is left untouched and no progress events are raised.
			if (CardSelectFileByFileID(pAppFile.IntFileID))
			{
				OnFileReadProgress(new FileReadProgressEventArgs(pAppFile.FileIDHexString,
				                                                 FileReadState.Downloading, 0));
				// CardReadBinary returns null on a failed read, and that null is stored as the
				// contents while ReadFile still returns true.
				pAppFile.Contents = CardReadBinary(pAppFile);
				if (pAppFile.HasSignature)
				{
					OnFileReadProgress(new FileReadProgressEventArgs(pAppFile.FileIDHexString,
					                                                 FileReadState.Signing, 100));
					OnFileReadProgress(new FileReadProgressEventArgs(pAppFile.FileIDHexString,
					                                                 true, FileReadState.Downloading, 65));
					pAppFile.FileSignature = CardReadSignature();

					OnFileReadProgress(new FileReadProgressEventArgs(pAppFile.FileIDHexString,
					                                                 true, FileReadState.Signing, 100));
				}
				OnFileReadProgress(new FileReadProgressEventArgs(pAppFile, FileReadState.Signing));

				return true;
			}
			else
			{
				return false;
			}
		}

		// Handle change in otherinfo in the Source Device (Currently not used)
		public override void SourceDeviceInfoChanged()
		{
		}

		protected override void OnDeviceReadComplete(DeviceReadCompleteEventArgs e)
		{
			// The master file is written before the base class raises the completion event. An
			// exception from the write therefore reaches the caller instead of that event.
			if (SaveCardFileLocally)
			{
				WriteMasterFile();
			}
			base.OnDeviceReadComplete(e);
		}

		public void WriteMasterFile()
		{
			// Both the tachograph application entry and its identification entry must be present
			// in MasterFile, or the lookup or cast throws.
			DriverTachographFile ddf = (DriverTachographFile)MasterFile.Files[TachographApplicationFile.FileIDString];
			// Produces a name such as "\HolderName.ddMMyyyy.HHmmss", taking the date and the time
			// from two separate clock reads. The leading backslash joins it to the root path
			// inside WriteXml.
			string Postfix = "\\" + ToFileNamePart(((DriverCardIdentificationFile)ddf.Files[IdentificationFile.FileIDString]).DriverCardHolderIdentification.CardHolderName.HolderFullName)
			                 + "." + DateTime.Now.ToString("ddMMyyyy") + "." + DateTime.Now.ToString("HHmmss");
			try
			{
				if (!Directory.Exists(mDataDestinationRootPath))
				{
					Directory.CreateDirectory(mDataDestinationRootPath);
				}
				MasterFile.
					WriteXml(mDataDestinationRootPath, Postfix + ".xml");
			}
			catch
			{
				throw;
			}
		}

		// Not currently required, could change later
		public override DigitalFile ReadNoActivity()
		{
			return null;
		}

		public override GenerationEnum CardGeneration()
		{
			// ignoreException is true, so a failed select here only means the card is treated as
			// generation one, with no exception event.
			if (CardSelectFileByName(new byte[] { 0xFF, 0x53, 0x4D, 0x52, 0x44, 0x54 }, true))
			{
				mExistingCardGeneration = GenerationEnum.GenerationTwo;
			}
			else
			{
				mExistingCardGeneration = GenerationEnum.GenerationOne;
			}

			return mExistingCardGeneration;
		}

		public override TachoFileType GetFileType()
		{
			// Select the application directory by name. Success marks generation one, which the
			// select by file ID below depends on.
			new DriverTachographFile(null, null);
			// Get the reponse for the Tachograph_App DF Select
			if (!CardSelectFileByName(new byte[] { 0xFF, 0x54, 0x41, 0x43, 0x48, 0x4F }))
			{
				return TachoFileType.Unknown;
			}
			else
			{
				mExistingCardGeneration = GenerationEnum.GenerationOne;
			}
			GenericApplicationIdentificationFile geaf = new GenericApplicationIdentificationFile();

			if (!CardSelectFileByFileID(geaf.IntFileID))
			{
				return TachoFileType.Unknown;
			}

			geaf.Contents = CardReadBinary(geaf);
			if (geaf.Contents == null)
			{
				return TachoFileType.Unknown;
			}
			// Only the first byte of the identification file decides the type. Values 1 to 5 map
			// to the five generation one card kinds, and anything else is Unknown.
			int fileTypeId = geaf.Contents[0];
			switch (fileTypeId)
			{
				case 0x01:
					return TachoFileType.Generation1Driver;
				case 0x02:
					return TachoFileType.Generation1Company;
				case 0x03:
					return TachoFileType.Generation1Workshop;
				case 0x04:
					return TachoFileType.Generation1Control;
				case 0x05:
					return TachoFileType.Generation1Manufacturing;
				default:
					return TachoFileType.Unknown;
			}
		}

		public bool WriteDownloadDate(byte[] pTimeStampBytes)
		{
			try
			{
				// Connects and calls GetFileType so that the application directory and the
				// generation flag are set before the download file is selected.
				iCard.Connect(iCard.ListReaders()[0], SHARE.Shared, PROTOCOL.T0orT1);
				iCard.GetAttribute(SCARD_ATTR_VALUE.ATR_STRING);
				GetFileType();

				DriverCardDownloadFile dl = new DriverCardDownloadFile(null);
				dl.HasSignature = false;
				if (CardSelectFileByFileID(dl.IntFileID))
				{
					dl.Contents = CardReadBinary(dl);
					// The timestamp bytes are written at offset 0 of the selected download file.
					// The contents read just before are not compared with them.
					return CardUpdateBinary(pTimeStampBytes);
				}
				return false;
			}
			catch (Exception ex)
			{
				OnDeviceException(new SourceDeviceExceptionEventArgs(ex));
			}

			return false;
		}

		public string DataDestinationRootPath
		{
			get { return mDataDestinationRootPath; }
			set { mDataDestinationRootPath = value; }
		}

		public bool SaveCardFileLocally
		{
			// True only for a non-null, non-empty path, so an empty string turns off the local XML
			// save.
			get { return mDataDestinationRootPath != null && mDataDestinationRootPath != string.Empty; }
		}

		public int CardReadersCount
		{
			get { return mCardReadersCount; }
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Replaces each character that is not valid in a file name with '_', so "A/B" becomes
		/// "A_B". A null name comes back as null.
		/// </summary>
		private static string ToFileNamePart(string pName)
		{
			if (pName == null)
			{
				return pName;
			}
			char[] invalid = Path.GetInvalidFileNameChars();
			char[] chars = pName.ToCharArray();
			for (int i = 0; i < chars.Length; i++)
			{
				if (Array.IndexOf(invalid, chars[i]) >= 0)
				{
					chars[i] = '_';
				}
			}
			return new string(chars);
		}

		/// <summary>
		/// Keeps the selected application directory in line with the file type byte. For 0x02 and
		/// 0x03 it switches from generation one to the other directory, and for any other byte it
		/// switches from generation two back to Tachograph_App. A failed switch sets
		/// NotInitialised. After that, neither branch selects again until GetFileType or
		/// CardGeneration resets the flag.
		/// </summary>
		private void Switch_Generation_DF_Files(byte FileTypeId)
		{
			switch (FileTypeId)
			{
				case 0x02:
				case 0x03:
					if (mExistingCardGeneration == GenerationEnum.GenerationOne)
					{
						if (CardSelectFileByName(new byte[] { 0xFF, 0x53, 0x4D, 0x52, 0x44, 0x54 }))
						{
							mExistingCardGeneration = GenerationEnum.GenerationTwo;
						}
						else
						{
							mExistingCardGeneration = GenerationEnum.NotInitialised;
						}
					}
					break;

				default:
					if (mExistingCardGeneration == GenerationEnum.GenerationTwo)
					{
						if (CardSelectFileByName(new byte[] { 0xFF, 0x54, 0x41, 0x43, 0x48, 0x4F }))
							// Tachograph_App DF
						{
							mExistingCardGeneration = GenerationEnum.GenerationOne;
						}
						else
						{
							mExistingCardGeneration = GenerationEnum.NotInitialised;
						}
					}
					break;
			}
		}

		private bool CardSelectFileByFileID(int pEFileID)
		{
			// The file ID packs three values. The low byte is the type byte used to switch
			// directories, and bits 8 to 23 hold the two-byte file identifier. For example,
			// 0x050102 switches on 0x02 and selects file 05 01.
			Switch_Generation_DF_Files((byte)(pEFileID & 0xFF));

			byte[] fid = new byte[2];
			fid[0] = (byte)((pEFileID >> 16) & 0xFF);
			fid[1] = (byte)((pEFileID >> 8) & 0xFF);

			// The P1 value 0x02 selects by file identifier under the current directory, which is
			// why the directory switch must come first.
			APDUCommand cmdSelectFileFromID = new APDUCommand(0x00, 0xA4, 0x02, 0x0C, fid);
			return iCard.Transmit(cmdSelectFileFromID).IsSuccessful;
		}
		
		private void TrySetExpectedSize(ref ElementaryFile pEFile)
		{
			byte[] HeaderContents = new byte[5];

			// Reads the first four bytes of the file. The length is taken from byte 2, and from
			// byte 3 as well when byte 2 has its high bit set.
			var HeaderData = iCard.ReadBinary(0, 4);
			HeaderContents = Utilities.ArrayCopyTo(HeaderData.Data, 0, HeaderData.Data.Length);

			if (HeaderContents[2] == 0)
			{ 
				//Nothing could be read
				return;
			}
			// If byte 2 is 0x20, the size is 3 + 32 = 35. If byte 2 is 0x81 and byte 3 is 0x40,
			// the size is 3 + 64 + 1 = 68.
			int headerSize = (HeaderContents[2] & 0x80) != 0x80 ? 3 + HeaderContents[2] : 3 + HeaderContents[3] + (HeaderContents[2] & 0x7F);

			if (headerSize > 0)
			{
				pEFile.ExpectedSize = headerSize;
			}
		}
		
		private bool CardSelectFileByName(byte[] pFileName, bool ignoreException = false)
		{
			APDUCommand cmdCardSelectFileByName = new APDUCommand(0x00, 0xA4, 0x04, 0x0C, pFileName);
			APDUResponse rspCardSelectFileByName = iCard.Transmit(cmdCardSelectFileByName);
			if (!rspCardSelectFileByName.IsSuccessful && !ignoreException)
			{
				OnDeviceException(
					new SourceDeviceExceptionEventArgs("SendCommand to card failed. CardCommandAPDU: " +
					                                   cmdCardSelectFileByName + " ; CardResponseAPDU: " +
					                                   rspCardSelectFileByName));
			}

			return rspCardSelectFileByName.IsSuccessful;
		}

		private byte[] CardReadBinary(ElementaryFile pEFile)
		{
			//Might not be set if we try to read the overview files
			if (!pEFile.IsExpectedSizeSet)
			{
				TrySetExpectedSize(ref pEFile);
			}

			APDUResponse readBinaryRetVal;
			// The expected size is used when it is known; otherwise the file's maximum size is
			// used. A size of zero or less becomes int.MaxValue, so the read then continues until
			// a wrong-length reply shortens it.
			var bytesToRead = !pEFile.IsExpectedSizeSet ? pEFile.SizeMaxBytes : pEFile.ExpectedSize;
			bytesToRead = bytesToRead > 0 ? bytesToRead : int.MaxValue;

			List<byte> retVal = new List<byte>();
			// Files shorter than 256 bytes are fetched with one command, since the length has to
			// fit in one byte.
			if (bytesToRead < 256 && bytesToRead > 0)
			{
				readBinaryRetVal = iCard.ReadBinary(0, (byte)bytesToRead);
				if (!readBinaryRetVal.IsSuccessful)
				{
					OnDeviceException(
						new SourceDeviceExceptionEventArgs("ReadBinary to card failed. CardResponseAPDU: " +
						                                   readBinaryRetVal));
					return null;
				}
				OnFileReadProgress(new FileReadProgressEventArgs(pEFile.FileIDHexString,
				                                                 FileReadState.Done, 100));
				return readBinaryRetVal.Data;
			}

			byte fileReadSize = 0xFF;
			int offset = 0;
			int bytesRead = 0;
			var progress = 0;
			// Gives the number of chunks of 255 bytes. For 600 bytes this is 3, so each chunk adds
			// round(33.3) = 33 to the progress.
			int iterations = (bytesToRead / fileReadSize) + (bytesToRead % fileReadSize > 0 ? 1 : 0);

			var singleProgressContribution = (int)Math.Round(100.0 / iterations);

			// Full 255-byte chunks are read only while at least one full chunk remains. For 600
			// bytes, two chunks bring bytesRead to 510, and the remaining 90 bytes are left for
			// the tail read below.
			while (bytesRead < bytesToRead && (bytesToRead - bytesRead) / fileReadSize > 0)
			{
				offset = bytesRead;
				readBinaryRetVal = iCard.ReadBinary(offset, fileReadSize);
				if (!readBinaryRetVal.IsSuccessful)
				{
					if (readBinaryRetVal.Status == 0x6700) // Wrong length 
					{
						// On a wrong-length reply, the accepted length is searched for by halving.
						// It starts at 127 with a step of 128, and the step halves on each pass
						// (64, 32, ... 0). The length grows by the step after a success and
						// shrinks by it after another wrong-length reply.
						byte newreadlength = (byte)(fileReadSize/2);
						byte step = (byte)(fileReadSize - newreadlength);

						do
						{
							step /= 2;

							readBinaryRetVal = iCard.ReadBinary(offset, newreadlength);

							// When the step reaches 0 and the read succeeds, this length marks the
							// end of the data. Setting bytesToRead here stops the outer loop and
							// skips the tail read.
							if (readBinaryRetVal.IsSuccessful && step == 0)
							{
								bytesToRead = bytesRead + newreadlength;

								break;
							}
							else if (readBinaryRetVal.IsSuccessful)
							{
								newreadlength = (byte)(newreadlength + (step <= 0 ? 1 : step));
							}
							else if (!readBinaryRetVal.IsSuccessful && readBinaryRetVal.Status == 0x6700)
							{
								// Once the step is 0, the length falls by 1 on each wrong-length
								// reply until a read succeeds. Because step is a byte, the do loop
								// ends only through its breaks.
								newreadlength = (byte)(newreadlength - (step <= 0 ? 1 : step));
							}
							else
							{
								break;
							}

							newreadlength = newreadlength > fileReadSize ? fileReadSize : newreadlength;
						} while (step >= 0);

						// Reads again at the length that was found, and the outer code keeps that
						// data.
						readBinaryRetVal = iCard.ReadBinary(offset, newreadlength);
					}

					if (!readBinaryRetVal.IsSuccessful)
					{
						OnDeviceException(
							new SourceDeviceExceptionEventArgs("ReadBinary to card failed. CardResponseAPDU: " +
							                                   readBinaryRetVal));
						return null;
					}
				}
				retVal.AddRange(readBinaryRetVal.Data);
				bytesRead += readBinaryRetVal.Data.Length;

				// Progress stops at 100, because rounding up each chunk's share could push the sum
				// past it.
				progress = progress + singleProgressContribution > 100 ? 100 : progress + singleProgressContribution;
				OnFileReadProgress(new FileReadProgressEventArgs(pEFile.FileIDHexString,
				                                                 FileReadState.Done, progress));
			}

			if (bytesRead < bytesToRead)
			{
				offset = bytesRead;
				readBinaryRetVal = iCard.ReadBinary(offset, (byte)(bytesToRead - bytesRead));
				if (!readBinaryRetVal.IsSuccessful)
				{
					OnDeviceException(
						new SourceDeviceExceptionEventArgs("ReadBinary to card failed. CardResponseAPDU: " +
						                                   readBinaryRetVal));
					return null;
				}
				retVal.AddRange(readBinaryRetVal.Data);

				progress = 100;
				OnFileReadProgress(new FileReadProgressEventArgs(pEFile.FileIDHexString,
				                                                 FileReadState.Done, progress));
			}
			return retVal.ToArray();
		}

		// Reads the signature
		private byte[] CardReadSignature()
		{
			// The hash command runs before the signature command, and each failure is reported and
			// gives null.
			APDUCommand psoCommand = new APDUCommand(0x80, 0x2A, 0x90, 0x00, null); // PSO:HASH
			APDUResponse psoResponse = iCard.Transmit(psoCommand);

			if (!psoResponse.IsSuccessful)
			{
				OnDeviceException(
					new SourceDeviceExceptionEventArgs("SendCommand to card failed. CardCommandAPDU: " +
					                                   psoCommand + " ; CardResponseAPDU: " + psoResponse));
				return null;
			}

			psoCommand = new APDUCommand(0x00, 0x2A, 0x9E, 0x9A, null, // PSO:COMPUTE DIGITAL SIGNATURE
				mExistingCardGeneration == GenerationEnum.GenerationOne ? (byte)0x80 : (byte)0x40);
			psoResponse = iCard.Transmit(psoCommand);

			if (!psoResponse.IsSuccessful)
			{
				OnDeviceException(
					new SourceDeviceExceptionEventArgs("SendCommand to card failed. CardCommandAPDU: " +
					                                   psoCommand + " ; CardResponseAPDU: " + psoResponse));
				return null;
			}
			return psoResponse.Data;
		}

		private bool CardUpdateBinary(byte[] bytesToWrite)
		{
			// P1 and P2 are zero, so the bytes are written from the start of the currently
			// selected file.
			var updateCommand = new APDUCommand(0x00, 0xD6, 0x00, 0x00, bytesToWrite);
			var updateResult = iCard.Transmit(updateCommand);
			if (!updateResult.IsSuccessful)
			{
				OnDeviceException(
					new SourceDeviceExceptionEventArgs("SendCommand to card failed. CardCommandAPDU: " + updateCommand +
					                                   " ; CardResponseAPDU: " + updateResult));
			}
			return updateResult.IsSuccessful;
		}
		#endregion

		#region Event Handlers

		public void InsertedEvent()
		{
			// The previous master file is cleared first, so a failed read leaves MasterFile null
			// and a later removal raises no event.
			MasterFile = null;
			OnDeviceInserted(null);

			try
			{
				MasterFile = (DedicatedFile)Read();
			}
			catch (Exception)
			{
				throw;
			}

			if (MasterFile != null)
			{
				try
				{
					// Exceptions from the completion handlers, including the XML write, are
					// reported as device exceptions instead of being thrown from the card event.
					OnDeviceReadComplete(null);
				}
				catch (Exception ex)
				{
					OnDeviceException(new SourceDeviceExceptionEventArgs(ex));
				}
			}
			else
			{
				OnDeviceException(null);
			}
		}

		public void RemovedEvent()
		{
			// A removal is reported only for a card whose master file was read.
			if (MasterFile != null)
			{
				OnDeviceRemoved(null);
			}
		}

		/// <summary>
		/// Disposes the base first, then resets the card connection and stops the card events
		/// before dropping the reference. A second call skips the card steps because iCard is then
		/// null.
		/// </summary>
		public new void Dispose()
		{
			base.Dispose();
			if (iCard != null)
			{
				iCard.Disconnect(DISCONNECT.Reset);
				iCard.StopCardEvents();
				iCard = null;
			}
		}

		#endregion Event Handlers
	}

	public interface ICard
	{
		string[] ListReaders();
		void Connect(string Reader, SHARE ShareMode, PROTOCOL PreferredProtocols);
		void Disconnect(DISCONNECT Disposition);
		APDUResponse Transmit(APDUCommand ApduCmd);
		void BeginTransaction();
		void EndTransaction(DISCONNECT Disposition);
		byte[] GetAttribute(uint AttribId);
		int CardReadersCount();
	}

	#region CARD_STATE enumeration

	/// <summary>
	/// The values are single bits, so several states can be combined in one value.
	/// </summary>
	enum CARD_STATE : int
	{
		UNAWARE = 0x0000,
		IGNORE = 0x0001,
		CHANGED = 0x0002,
		UNKNOWN = 0x0004,
		UNAVAILABLE = 0x0008,
		EMPTY = 0x0010,
		PRESENT = 0x0020,
		ATRMATCH = 0x0040,
		EXCLUSIVE = 0x0080,
		INUSE = 0x0100,
		MUTE = 0x0200,
		UNPOWERED = 0x0400
	}

	#endregion //CARD_STATE enumeration

	#region DISCONNECT enumeration

	public enum DISCONNECT : int
	{
		Leave = 0,
		Reset = 1,
		Unpower = 2,
		Eject = 3
	}

	#endregion //DISCONNECT enumeration

	#region PROTOCOL enumeration

	public enum PROTOCOL : int
	{
		Undefined = 0,
		T0 = 1,
		T1 = 2,
		Raw = 65536,
		Default = -2147483648,
		/// <summary>
		/// Combines both protocol bits, giving 3.
		/// </summary>
		T0orT1 = T0 | T1
	}

	#endregion //PROTOCOL enumeration

	#region SCARD_IO_Request structure

	public struct SCard_IO_Request
	{
		public uint m_dwProtocol;
		public uint m_cbPciLength;
	}

	#endregion //SCARD_IO_Request structure

	#region SCARD_ReaderState structure

	public struct SCard_ReaderState
	{
		public string m_szReader;
		public IntPtr m_pvUserData;
		public uint m_dwCurrentState;
		public uint m_dwEventState;
		public uint m_cbAtr;

		/// <summary>
		/// Marshals the ATR as an inline array of exactly 32 bytes.
		/// </summary>
		[global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst =
			32)] public byte[] m_rgbAtr;
	}

	#endregion //SCARD_ReaderState structure

	#region SCOPE enumeration

	public enum SCOPE : int
	{
		User = 0,
		Terminal = 1,
		System = 2
	}

	#endregion //SCOPE enumeration

	#region SHARE enumeration

	public enum SHARE : int
	{
		Exclusive = 1,
		Shared = 2,
		Direct = 3
	}

	#endregion //SHARE enumeration

	#region CardInsertedEventHandler delegate

	public delegate void CardInsertedEventHandler();

	#endregion //CardInsertedEventHandler delegate

	#region CardRemovedEventHandler delegate

	public delegate void CardRemovedEventHandler();

	#endregion //CardRemovedEventHandler delegate
}
