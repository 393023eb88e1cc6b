using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// Base of every tachograph file: the card's elementary and dedicated files and the downloaded
	/// files made of them.
	/// </summary>
	public class DigitalFile : ICloneable
	{
		private byte[] mContents;

		public virtual byte[] Contents
		{
			get { return mContents; }
			set { mContents = value; }
		}

		public virtual TachoFileType TachoFileType
		{
			get { return TachoFileType.Unknown; }
		}

		public int SizeMinBytes { get; private set; }

		public int SizeMaxBytes { get; private set; }

		public void SetMinAndMaxBytes(long min, long max)
		{
			SizeMinBytes = (int)min;
			SizeMaxBytes = (int)max;
		}

		/// <summary>
		/// Key of the file in its parent's Files.
		/// </summary>
		internal virtual string Key
		{
			get { return string.Empty; }
		}

		/// <summary>
		/// Tells a card download (it starts with the EF_ICC tag 00 02 00) from a vehicle unit
		/// download (it starts with a TREP 76 01..05, 76 21..25 or 76 31..35); the same two
		/// bytes later mean the file carries a two-byte OPTAC prefix.
		/// </summary>
		public static TachoFileType GetSmartcardOrVUFileTypeFromContents(byte[] contents)
		{
			if (IsCardAt(contents, 0))
			{
				return TachoFileType.Card;
			}
			if (IsVehicleUnitAt(contents, 0))
			{
				return TachoFileType.VehicleUnit;
			}
			if (IsCardAt(contents, 2))
			{
				return TachoFileType.OPTACSmartcard;
			}
			if (IsVehicleUnitAt(contents, 2))
			{
				return TachoFileType.OPTACVehicleUnit;
			}
			return TachoFileType.Unknown;
		}

		private static bool IsCardAt(byte[] contents, int offset)
		{
			return contents != null && contents.Length >= offset + 5 && contents[offset] == 0x00 &&
			       contents[offset + 1] == 0x02 && contents[offset + 2] == 0x00;
		}

		private static bool IsVehicleUnitAt(byte[] contents, int offset)
		{
			return contents != null && contents.Length >= offset + 2 && contents[offset] == 0x76 &&
			       VUDownloadMasterFile.GetGeneration(contents[offset + 1]) != GenerationEnum.NotInitialised;
		}

		public virtual object Clone()
		{
			DigitalFile copy = (DigitalFile)MemberwiseClone();
			copy.mContents = mContents == null ? null : (byte[])mContents.Clone();
			return copy;
		}

		/// <summary>
		/// Writes the file as an element named after its type, with its file ID.
		/// </summary>
		internal void WriteXmlElement(XmlWriter writer)
		{
			writer.WriteStartElement(GetType().Name);
			writer.WriteAttributeString("FileID", Key);
			WriteXmlBody(writer);
			writer.WriteEndElement();
		}

		internal virtual void WriteXmlBody(XmlWriter writer)
		{
			WriteHex(writer, "Contents", Contents);
		}

		internal static void WriteHex(XmlWriter writer, string name, byte[] value)
		{
			if (value != null)
			{
				writer.WriteElementString(name, BitConverter.ToString(value).Replace("-", ""));
			}
		}
	}

	/// <summary>
	/// An EF of a tachograph card. IntFileID packs the 2-byte file ID and the download-file
	/// appendix (00 Gen1 data, 02 Gen2 data) as FID_hi &lt;&lt; 16 | FID_lo &lt;&lt; 8 | appendix.
	/// </summary>
	public class ElementaryFile : DigitalFile
	{
		private int mExpectedSize;

		public ElementaryFile(int intFileID)
		{
			IntFileID = intFileID;
			SetMinAndMaxBytes(0, ushort.MaxValue);
		}

		public int IntFileID { get; private set; }

		/// <summary>
		/// Four hex digits of the file ID for Gen1 EFs ("0520"), followed by the appendix for Gen2
		/// EFs ("052002"), so both generations can share one DF.
		/// </summary>
		public string FileIDHexString
		{
			get { return ToFileIDString(IntFileID); }
		}

		internal static string ToFileIDString(int intFileID)
		{
			return (intFileID & 0xFF) == 0 ? (intFileID >> 8).ToString("X4") : intFileID.ToString("X6");
		}

		internal override string Key
		{
			get { return FileIDHexString; }
		}

		public GenerationEnum Generation
		{
			get { return (IntFileID & 0xFF) >= 2 ? GenerationEnum.GenerationTwo : GenerationEnum.GenerationOne; }
		}

		public bool HasSignature { get; set; }

		public byte[] FileSignature { get; set; }

		public int ExpectedSize
		{
			get { return mExpectedSize; }
			set
			{
				mExpectedSize = value;
				IsExpectedSizeSet = true;
			}
		}

		public bool IsExpectedSizeSet { get; private set; }

		public override object Clone()
		{
			ElementaryFile copy = (ElementaryFile)base.Clone();
			copy.FileSignature = FileSignature == null ? null : (byte[])FileSignature.Clone();
			return copy;
		}

		/// <summary>
		/// The EF as it stands in a downloaded card file: tag (FID + appendix), length, data, and
		/// the signature under the next appendix.
		/// </summary>
		internal void WriteTlv(Stream stream)
		{
			WriteTlv(stream, IntFileID, Contents);
			if (FileSignature != null)
			{
				WriteTlv(stream, IntFileID + 1, FileSignature);
			}
		}

		internal static void WriteTlv(Stream stream, int tag, byte[] value)
		{
			value = value ?? new byte[0];
			stream.WriteByte((byte)(tag >> 16));
			stream.WriteByte((byte)(tag >> 8));
			stream.WriteByte((byte)tag);
			stream.WriteByte((byte)(value.Length >> 8));
			stream.WriteByte((byte)value.Length);
			stream.Write(value, 0, value.Length);
		}

		internal override void WriteXmlBody(XmlWriter writer)
		{
			base.WriteXmlBody(writer);
			WriteHex(writer, "Signature", FileSignature);
		}
	}

	/// <summary>
	/// Files of a DF by key, in the order they were added. A missing key gives null.
	/// </summary>
	public class FileCollection : IEnumerable<DigitalFile>
	{
		private readonly List<DigitalFile> mFiles = new List<DigitalFile>();

		public DigitalFile this[string key]
		{
			get { return mFiles.Find(f => f.Key == key); }
		}

		public int Count
		{
			get { return mFiles.Count; }
		}

		internal void Add(DigitalFile file)
		{
			mFiles.RemoveAll(f => f.Key == file.Key);
			mFiles.Add(file);
		}

		internal void Remove(DigitalFile file)
		{
			mFiles.Remove(file);
		}

		public IEnumerator<DigitalFile> GetEnumerator()
		{
			return mFiles.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	/// <summary>
	/// A DF: a folder of EFs and DFs. Once it holds files, its Contents are the downloaded-file
	/// bytes of all of them, made afresh on every read so a changed EF shows at once.
	/// </summary>
	public class DedicatedFile : DigitalFile
	{
		private FileCollection mFiles = new FileCollection();
		private readonly string mFileID;

		protected DedicatedFile(string fileID)
		{
			mFileID = fileID;
		}

		public FileCollection Files
		{
			get { return mFiles; }
		}

		public DigitalFile this[string fileId]
		{
			get { return mFiles[fileId]; }
		}

		internal override string Key
		{
			get { return mFileID; }
		}

		public override byte[] Contents
		{
			get
			{
				if (mFiles.Count == 0)
				{
					return base.Contents;
				}
				using (MemoryStream stream = new MemoryStream())
				{
					WriteTlv(stream);
					return stream.ToArray();
				}
			}
			set { base.Contents = value; }
		}

		private void WriteTlv(Stream stream)
		{
			foreach (DigitalFile file in mFiles)
			{
				if (file is ElementaryFile)
				{
					((ElementaryFile)file).WriteTlv(stream);
				}
				else if (file is DedicatedFile)
				{
					((DedicatedFile)file).WriteTlv(stream);
				}
			}
		}

		/// <summary>
		/// All EFs below this DF, depth first.
		/// </summary>
		internal IEnumerable<ElementaryFile> AllElementaryFiles()
		{
			foreach (DigitalFile file in mFiles)
			{
				if (file is ElementaryFile)
				{
					yield return (ElementaryFile)file;
				}
				else if (file is DedicatedFile)
				{
					foreach (ElementaryFile ef in ((DedicatedFile)file).AllElementaryFiles())
					{
						yield return ef;
					}
				}
			}
		}

		public override object Clone()
		{
			DedicatedFile copy = (DedicatedFile)base.Clone();
			copy.mFiles = new FileCollection();
			foreach (DigitalFile file in mFiles)
			{
				copy.mFiles.Add((DigitalFile)file.Clone());
			}
			return copy;
		}

		/// <summary>
		/// Writes the file tree as XML to fileName in directory. A leading path separator on the
		/// name is ignored.
		/// </summary>
		public void WriteXml(string directory, string fileName)
		{
			string path = Path.Combine(directory, fileName.TrimStart('\\', '/'));
			XmlWriterSettings settings = new XmlWriterSettings { Indent = true };
			using (XmlWriter writer = XmlWriter.Create(path, settings))
			{
				writer.WriteStartDocument();
				WriteXmlElement(writer);
				writer.WriteEndDocument();
			}
		}

		internal override void WriteXmlBody(XmlWriter writer)
		{
			if (mFiles.Count == 0)
			{
				base.WriteXmlBody(writer);
			}
			foreach (DigitalFile file in mFiles)
			{
				file.WriteXmlElement(writer);
			}
		}
	}

	/// <summary>
	/// The root of a card (MF, 3F00) or of a downloaded file. A bare MasterFile only carries the
	/// bytes of a file that has not been parsed yet.
	/// </summary>
	public class MasterFile : DedicatedFile
	{
		public MasterFile()
			: base("3F00")
		{
		}

		public void WriteBinary(Stream stream)
		{
			byte[] contents = Contents ?? new byte[0];
			stream.Write(contents, 0, contents.Length);
		}
	}
}
