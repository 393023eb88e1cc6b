/*
 * Reads a generation-two card one EF at a time through SmartcardMasterFile.ReadMasterFile, using
 * StrictCard as the source device. StrictCard serves EFs from TachoFileBuilder's bytes and records
 * every EF asked for with the wrong size. The test passes when no wrong sizes were recorded and
 * the assembled Contents equal the input bytes.
 */
using System.Collections.Generic;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.DigitalTachograph.Entities.Generation;
using Valvatec.TestData;
using Xunit;

namespace Entities.Tests
{
	public class CardReadTests
	{
		/// <summary>
		/// Answers EF reads as a card does: an EF must be asked for with its exact size, except
		/// the TLV-coded certificates whose size is found while reading.
		/// </summary>
		private class StrictCard : SourceDevice
		{
			private readonly Dictionary<int, byte[]> mEfs = new Dictionary<int, byte[]>();
			private readonly bool mGeneration2;
			public readonly List<string> WrongSizes = new List<string>();

			/// <summary>
			/// Splits the file into records, each a 3-byte file ID, a 2-byte big-endian length and
			/// then the value. For example, bytes 0A 0B 0C 00 10 give ID 0x0A0B0C with 16 value
			/// bytes, and the next record starts 21 bytes later. If an ID appears twice, the later
			/// record replaces the earlier one.
			/// </summary>
			public StrictCard(byte[] file, bool generation2)
			{
				mGeneration2 = generation2;
				for (int offset = 0; offset < file.Length;)
				{
					int length = file[offset + 3] << 8 | file[offset + 4];
					byte[] value = new byte[length];
					System.Array.Copy(file, offset + 5, value, 0, length);
					mEfs[file[offset] << 16 | file[offset + 1] << 8 | file[offset + 2]] = value;
					offset += 5 + length;
				}
			}

			/// <summary>
			/// Returns false for an ID it does not hold. A request is logged in WrongSizes when its
			/// ExpectedSize is larger than the stored value, or when a generation-one EF has no
			/// expected size set. It still answers, with the value cut to ExpectedSize. The
			/// signature is the entry stored at the next ID up, so a signed EF without one throws
			/// KeyNotFoundException.
			/// </summary>
			public override bool ReadFile(ElementaryFile file)
			{
				byte[] value;
				if (!mEfs.TryGetValue(file.IntFileID, out value))
				{
					return false;
				}
				if (file.IsExpectedSizeSet && file.ExpectedSize > value.Length || !file.IsExpectedSizeSet && file.Generation == GenerationEnum.GenerationOne)
				{
					WrongSizes.Add(file.FileIDHexString);
				}
				file.Contents = file.IsExpectedSizeSet ? value.Take(file.ExpectedSize).ToArray() : value;
				file.FileSignature = file.HasSignature ? mEfs[file.IntFileID + 1] : null;
				return true;
			}

			public override TachoFileType GetFileType() => TachoFileType.Generation1Driver;
			public override GenerationEnum CardGeneration() => mGeneration2 ? GenerationEnum.GenerationTwo : GenerationEnum.GenerationOne;
			public override bool StartSourceDevice() => true;
			public override void StopSourceDevice() { }
			public override DigitalFile Read() => null;
			public override DigitalFile ReadNoActivity() => null;
		}

		[Fact]
		public void CardIsReadEfByEfWithTheSizesOfItsApplicationIdentification()
		{
			byte[] file = TachoFileBuilder.DriverCard(true);
			StrictCard card = new StrictCard(file, true);

			DriverCardMasterFile master = (DriverCardMasterFile)new SmartcardMasterFile().ReadMasterFile(card);

			// An empty WrongSizes list means every EF was asked for with a size that fits its
			// stored value.
			Assert.Empty(card.WrongSizes);
			Assert.Equal(file, master.Contents);
		}
	}
}
