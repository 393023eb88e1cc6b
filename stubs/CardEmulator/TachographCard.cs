// Stand-in for a tachograph driver card: the card's file system and command set, built from a
// driver-card download file. Each block of the file is tag (FID 2 bytes + appendix 1 byte), length
// (2 bytes, big-endian), value; appendix 00/01 are the generation 1 EF and its signature, 02/03 the
// generation 2 ones. UPDATE BINARY is written back into the file, as the card keeps it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CardEmulator
{
	internal sealed class TachographCard
	{
		private const int MF = 0;
		private const int DFTachograph = 1;
		private const int DFTachographG2 = 2;

		private static readonly byte[] TachographAid = { 0xFF, 0x54, 0x41, 0x43, 0x48, 0x4F };
		private static readonly byte[] TachographG2Aid = { 0xFF, 0x53, 0x4D, 0x52, 0x44, 0x54 };

		// TS 3B, T0 80 (TD1 follows), TD1 80 (T=0, TD2 follows), TD2 01 (T=1), TCK.
		public readonly byte[] Atr = { 0x3B, 0x80, 0x80, 0x01, 0x01 };

		private readonly string mPath;
		private readonly byte[] mImage;

		// Key: DF << 16 | FID. Value: offset and length of the EF's bytes in the image.
		private readonly Dictionary<int, int[]> mFiles = new Dictionary<int, int[]>();
		private readonly Dictionary<int, int[]> mSignatures = new Dictionary<int, int[]>();

		private int mCurrentDF;
		private int mSelectedKey = -1;
		private int mHashedKey = -1;

		public TachographCard(string path)
		{
			mPath = path;
			mImage = File.ReadAllBytes(path);
			int pos = 0;
			while (pos + 5 <= mImage.Length)
			{
				int fid = (mImage[pos] << 8) | mImage[pos + 1];
				int appendix = mImage[pos + 2];
				int length = (mImage[pos + 3] << 8) | mImage[pos + 4];
				if (appendix > 3 || pos + 5 + length > mImage.Length)
				{
					break;
				}
				// EF ICC and EF IC sit in the MF; the rest in the DF of their generation.
				int df = fid == 0x0002 || fid == 0x0005 ? MF : appendix < 2 ? DFTachograph : DFTachographG2;
				((appendix & 1) == 0 ? mFiles : mSignatures)[(df << 16) | fid] = new[] { pos + 5, length };
				pos += 5 + length;
			}
		}

		public void Reset()
		{
			mCurrentDF = MF;
			mSelectedKey = -1;
			mHashedKey = -1;
		}

		public byte[] Process(byte[] apdu)
		{
			if (apdu.Length < 4)
			{
				return Status(0x6700);
			}
			// Case 1: header only; case 2: header + Le; case 3: header + Lc + data; case 4: + Le.
			int lc = apdu.Length > 5 ? Math.Min(apdu[4], apdu.Length - 5) : 0;
			byte[] data = new byte[lc];
			Array.Copy(apdu, apdu.Length > 5 ? 5 : 0, data, 0, lc);
			int le = apdu.Length == 5 ? apdu[4] : apdu.Length == 6 + lc ? apdu[5 + lc] : -1;
			le = le == 0 ? 256 : le;
			int offset = ((apdu[2] & 0x7F) << 8) | apdu[3];

			switch (apdu[1])
			{
				case 0xA4:
					return apdu[2] == 0x04 ? SelectByName(data) : SelectByFileId(data);
				case 0xB0:
					return ReadBinary(offset, le);
				case 0xD6:
					return UpdateBinary(offset, data);
				case 0x2A:
					if (apdu[2] == 0x90 && apdu[3] == 0x00)
					{
						return Hash();
					}
					if (apdu[2] == 0x9E && apdu[3] == 0x9A)
					{
						return Sign(le);
					}
					return Status(0x6A86);
				default:
					return Status(0x6D00);
			}
		}

		private byte[] SelectByName(byte[] aid)
		{
			int df = aid.SequenceEqual(TachographAid) ? DFTachograph : aid.SequenceEqual(TachographG2Aid) ? DFTachographG2 : -1;
			if (df < 0 || !mFiles.Keys.Any(k => k >> 16 == df))
			{
				return Status(0x6A82);
			}
			mCurrentDF = df;
			mSelectedKey = -1;
			return Status(0x9000);
		}

		// An EF is looked up in the current DF, then in the MF.
		private byte[] SelectByFileId(byte[] fid)
		{
			if (fid.Length != 2)
			{
				return Status(0x6A87);
			}
			int id = (fid[0] << 8) | fid[1];
			int key = (mCurrentDF << 16) | id;
			if (!mFiles.ContainsKey(key))
			{
				key = (MF << 16) | id;
				if (!mFiles.ContainsKey(key))
				{
					return Status(0x6A82);
				}
			}
			mSelectedKey = key;
			return Status(0x9000);
		}

		private byte[] ReadBinary(int offset, int le)
		{
			if (mSelectedKey < 0)
			{
				return Status(0x6986);
			}
			int[] ef = mFiles[mSelectedKey];
			if (offset >= ef[1])
			{
				return Status(0x6B00);
			}
			if (le < 0 || offset + le > ef[1])
			{
				return Status(0x6700);
			}
			byte[] response = new byte[le + 2];
			Array.Copy(mImage, ef[0] + offset, response, 0, le);
			response[le] = 0x90;
			return response;
		}

		private byte[] UpdateBinary(int offset, byte[] data)
		{
			if (mSelectedKey < 0)
			{
				return Status(0x6986);
			}
			int[] ef = mFiles[mSelectedKey];
			if (data.Length == 0 || offset + data.Length > ef[1])
			{
				return Status(0x6700);
			}
			Array.Copy(data, 0, mImage, ef[0] + offset, data.Length);
			File.WriteAllBytes(mPath, mImage);
			return Status(0x9000);
		}

		// PSO: HASH takes the selected EF; PSO: COMPUTE DIGITAL SIGNATURE then answers with that
		// EF's signature from the download file.
		private byte[] Hash()
		{
			if (mSelectedKey < 0)
			{
				return Status(0x6985);
			}
			mHashedKey = mSelectedKey;
			return Status(0x9000);
		}

		private byte[] Sign(int le)
		{
			if (mHashedKey < 0)
			{
				return Status(0x6985);
			}
			int[] signature;
			byte[] response;
			if (mSignatures.TryGetValue(mHashedKey, out signature))
			{
				response = new byte[signature[1] + 2];
				Array.Copy(mImage, signature[0], response, 0, signature[1]);
			}
			else
			{
				response = new byte[Math.Max(le, 0) + 2];
			}
			response[response.Length - 2] = 0x90;
			return response;
		}

		private static byte[] Status(int sw)
		{
			return new[] { (byte)(sw >> 8), (byte)sw };
		}
	}
}
