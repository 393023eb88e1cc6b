/*
 * Turns a tachograph file, given as an in-memory buffer or a path, into DigitalFile objects
 * through the SourceDevice interface. The base reader returns the raw bytes in a MasterFile; its
 * GetNormalisedContents drops the first two bytes when the shared content check classes them as an
 * OPTAC card or vehicle unit file. The card reader splits the normalised bytes once into
 * tag-length-value entries and answers ReadFile from them, so SmartcardMasterFile.ReadMasterFile
 * can read a downloaded card file as if it were a card. The vehicle unit reader checks the
 * normalised bytes before wrapping them.
 */
using System.Collections.Generic;
using System.IO;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// Where a file reader takes its bytes from: ContentsBuffer, or else the file FileName.
	/// </summary>
	public class DigitalTachoFileReaderSourceDeviceInfo
	{
		public string FileName { get; set; }

		public byte[] ContentsBuffer { get; set; }

		public TachoFileType TachoFileType { get; set; }
	}

	/// <summary>
	/// Reads a tachograph file as it is: Read returns a MasterFile holding the file's bytes.
	/// </summary>
	public class DigitalTachoFileReader : SourceDevice
	{
		protected DigitalTachoFileReader()
		{
		}

		public DigitalTachoFileReader(DigitalTachoFileReaderSourceDeviceInfo sourceDeviceInfo)
		{
			SourceDeviceInfo = sourceDeviceInfo;
		}

		public DigitalTachoFileReaderSourceDeviceInfo SourceDeviceInfo { get; set; }

		public override bool StartSourceDevice()
		{
			// There is no device to open here, so starting only sets the flag.
			mStarted = true;
			return mStarted;
		}

		public override void StopSourceDevice()
		{
			mStarted = false;
		}

		public override DigitalFile Read()
		{
			return new MasterFile { Contents = GetFileContents() };
		}

		public override DigitalFile ReadNoActivity()
		{
			return null;
		}

		public override bool ReadFile(ElementaryFile pAppFile)
		{
			return false;
		}

		protected byte[] GetFileContents()
		{
			// ContentsBuffer takes precedence, and FileName is read only when the buffer is null.
			// Without a buffer, every call reads the file from disk again.
			return SourceDeviceInfo.ContentsBuffer ?? File.ReadAllBytes(SourceDeviceInfo.FileName);
		}

		/// <summary>
		/// The file's bytes without the two-byte OPTAC prefix, if it has one.
		/// </summary>
		protected byte[] GetNormalisedContents()
		{
			byte[] contents = GetFileContents();
			TachoFileType type = GetSmartcardOrVUFileTypeFromContents(contents);
			if (type == TachoFileType.OPTACSmartcard || type == TachoFileType.OPTACVehicleUnit)
			{
				// The copy is two bytes shorter and starts at offset 2 of the original.
				byte[] stripped = new byte[contents.Length - 2];
				System.Buffer.BlockCopy(contents, 2, stripped, 0, stripped.Length);
				return stripped;
			}
			return contents;
		}

		private static TachoFileType GetSmartcardOrVUFileTypeFromContents(byte[] contents)
		{
			return DigitalFile.GetSmartcardOrVUFileTypeFromContents(contents);
		}
	}

	/// <summary>
	/// Reads a downloaded card file (tag-length-value: FID + appendix, 2-byte length, data) as a
	/// card: ReadFile answers each EF from its tag, Read builds the typed master file.
	/// </summary>
	public class DigitalTachoCardFileReader : DigitalTachoFileReader
	{
		private Dictionary<int, byte[]> mTags;

		public DigitalTachoCardFileReader()
		{
		}

		public DigitalTachoCardFileReader(DigitalTachoFileReaderSourceDeviceInfo sourceDeviceInfo)
			: base(sourceDeviceInfo)
		{
		}

		private Dictionary<int, byte[]> Tags
		{
			get
			{
				// The entries are parsed on first use and kept for the life of the reader, so
				// later changes to SourceDeviceInfo are not seen.
				if (mTags == null)
				{
					mTags = ParseTlv(GetNormalisedContents());
				}
				return mTags;
			}
		}

		private static Dictionary<int, byte[]> ParseTlv(byte[] contents)
		{
			Dictionary<int, byte[]> tags = new Dictionary<int, byte[]>();
			int offset = 0;
			// Each entry has a 3-byte tag, then a 2-byte length, then the data. For example, an
			// entry at offset 0 with length 10 moves the offset to 15. Fewer than 5 trailing bytes
			// are ignored, while data cut short raises InvalidDataException.
			while (offset + 5 <= contents.Length)
			{
				int tag = TachoData.ReadInt(contents, offset, 3);
				int length = TachoData.ReadInt(contents, offset + 3, 2);
				if (offset + 5 + length > contents.Length)
				{
					throw new InvalidDataException("The card file ends inside the data of tag " + tag.ToString("X6") + ".");
				}
				byte[] value = new byte[length];
				System.Buffer.BlockCopy(contents, offset + 5, value, 0, length);
				// A tag that appears twice keeps the later value.
				tags[tag] = value;
				offset += 5 + length;
			}
			return tags;
		}

		public override DigitalFile Read()
		{
			return new SmartcardMasterFile().ReadMasterFile(this);
		}

		public override bool ReadFile(ElementaryFile pAppFile)
		{
			byte[] value;
			// The EF's integer ID is the tag, for example 0x050100 for the Gen1 application
			// identification.
			if (!Tags.TryGetValue(pAppFile.IntFileID, out value))
			{
				return false;
			}
			pAppFile.Contents = value;
			byte[] signature;
			// The signature is the entry under the next tag, for example 0x050101 for 0x050100.
			// HasSignature is overwritten by whether that entry exists, and FileSignature is left
			// null when it does not.
			pAppFile.HasSignature = Tags.TryGetValue(pAppFile.IntFileID + 1, out signature);
			pAppFile.FileSignature = signature;
			return true;
		}

		public override TachoFileType GetFileType()
		{
			// The bytes count as a card when either the Gen1 (0x050100) or the Gen2 (0x050102)
			// application identification is present.
			return Tags.ContainsKey(0x050100) || Tags.ContainsKey(0x050102) ? TachoFileType.Card : TachoFileType.Unknown;
		}

		public override GenerationEnum CardGeneration()
		{
			return Tags.ContainsKey(0x050102) ? GenerationEnum.GenerationTwo : GenerationEnum.GenerationOne;
		}
	}

	/// <summary>
	/// Reads a vehicle unit download file.
	/// </summary>
	public class VehicleUnitFileReader : DigitalTachoFileReader
	{
		public VehicleUnitFileReader(DigitalTachoFileReaderSourceDeviceInfo sourceDeviceInfo)
			: base(sourceDeviceInfo)
		{
		}

		public override DigitalFile Read()
		{
			byte[] contents = GetNormalisedContents();
			// The check runs again on the bytes with any prefix already removed, so only a vehicle
			// unit download gets through.
			if (DigitalFile.GetSmartcardOrVUFileTypeFromContents(contents) != TachoFileType.VehicleUnit)
			{
				throw new UnknownDigitalFileTypeException();
			}
			return new VUDownloadMasterFile(contents);
		}
	}
}
