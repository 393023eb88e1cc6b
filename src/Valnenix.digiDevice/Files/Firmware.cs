/*
 * Loads a firmware image from a file path or a byte array and reads its metadata from fixed
 * offsets. The metadata are a 64-byte header, a 16-byte language header at offset 65536, a stored
 * checksum and a product mask. The code tells three layouts apart: a header starting with hex
 * 000817FF, a header whose byte 8 is 0xAA, and any other. Every property chooses its offsets by
 * that test. ProductMask and Checksum are decoded once and cached, and the serial number checks
 * compare against the mask.
 */
using System;

using Valnenix.System;
using ObveRix.Cryptography;
using Valnenix.Files;

namespace Valnenix.digiDevice.Files
{
	public class Firmware
	{
		private string productMask = "";
		private TimeReal fileLastWrite;
		private byte[] fileHeader, languageHeader, fileContents;
		private byte fileHeaderType;
		private int checksum;

		/// <summary>
		/// Reads the whole file and records its last write time, which GetDeviceFileHeader uses
		/// when the header holds no timestamp.
		/// </summary>
		internal Firmware(string filename)
		{
			fileLastWrite = (TimeReal)global::System.IO.File.GetLastWriteTime(filename);

			using (global::System.IO.FileStream fs = new global::System.IO.FileStream(filename, global::System.IO.FileMode.Open, global::System.IO.FileAccess.Read, global::System.IO.FileShare.Read))
			{
				int flength = (int)fs.Length;

				global::System.IO.BinaryReader br = new global::System.IO.BinaryReader(fs);
				byte[] fileContentsLocal = br.ReadBytes(flength);
				br.Close();

				// Byte 8 selects the layout; an input shorter than 9 bytes throws
				// IndexOutOfRangeException here.
				fileHeaderType = fileContentsLocal[8];

				fileHeader = ByteArray.Subbyte(fileContentsLocal, 0, 64);
				// The language header is copied only when all 16 bytes after offset 65536 exist.
				// Otherwise it is all 0xFF, and LanguagesVersion returns null because byte 9 is
				// not 'V'.
				if (fileContentsLocal.Length >= 65536 + 16)
				{
					languageHeader = ByteArray.Subbyte(fileContentsLocal, 65536, 16);
				}
				else
				{
					languageHeader = new byte[16] { 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF };
				}
				fileContents = fileContentsLocal;
			}
		}

		/// <summary>
		/// Parses a byte array the same way; fileLastWrite is never assigned here and keeps its
		/// default value.
		/// </summary>
		internal Firmware(byte[] file)
		{
			fileHeaderType = file[8];

			fileHeader = ByteArray.Subbyte(file, 0, 64);

			if (file.Length > 65536)
			{
				languageHeader = ByteArray.Subbyte(file, 65536, 16);
			}
			else
			{
				languageHeader = new byte[16] { 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF };
			}

			fileContents = file;
		}

		/// <summary>
		/// Builds the 60-byte header sent to the device: a 4-byte timestamp, then header bytes 8 to
		/// 63 (56 bytes). Throws NotSupportedException for the 000817FF layout.
		/// </summary>
		public byte[] GetDeviceFileHeader()
		{
			if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
			{
				throw new NotSupportedException();
			}

			ByteArray byteArrayOutput = new ByteArray(60);

			// A header time equal to TimeReal.MinValue is treated as absent, so the file's last
			// write time fills the first 4 bytes instead.
			if (ByteArray.ToTimeReal(fileHeader, 4) == TimeReal.MinValue)
			{
				byteArrayOutput.SetRange(0, ByteArray.FromTimeReal(fileLastWrite));
			}
			else
			{
				byteArrayOutput.SetRange(0, ByteArray.Subbyte(fileHeader, 4, 4));
			}

			byteArrayOutput.SetRange(4, ByteArray.Subbyte(fileHeader, 8, 56));

			return byteArrayOutput.ToBytes();
		}

		/// <summary>
		/// Decodes 9 stored characters with Numeric.Decrypt: header offset 31 for the 000817FF
		/// layout, file offset 47 for 0xAA and 1000 otherwise. The result is cached in checksum,
		/// but a decoded 0 is decoded again on every read.
		/// </summary>
		public int Checksum
		{
			get
			{
				if (checksum == 0)
				{
					string numeric;

					if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
					{
						numeric = ByteArray.ToIA5String(fileHeader, 31, 9);
					}
					else
					{
						numeric = ByteArray.ToIA5String(fileContents, fileHeaderType == 0xAA ? 47 : 1000, 9);
					}

					checksum = Numeric.Decrypt(numeric);
				}

				return checksum;
			}
		}

		/// <summary>
		/// Recomputes a 16-bit-style sum over the layout's bytes and returns whether it equals the
		/// decoded Checksum.
		/// </summary>
		public bool IsChecksumCorrect()
		{
			int calcChecksum = 0;

			if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
			{
				byte[] productMaskArray = ByteArray.Subbyte(fileHeader, 23, 8);
				// For this layout, the content bytes summed start at offset 516.
				byte[] fileContentsArray = ByteArray.Subbyte(fileContents, 516, fileContents.Length - 516);

				// + binds tighter than ^, so each mask byte is XORed with i + 0x55: byte 0 with
				// 0x55, byte 1 with 0x56. The running sum is masked to 16 bits after each step.
				for (int i = 0; i < productMaskArray.Length; i++)
				{
					calcChecksum += i + 0x55 ^ productMaskArray[i];
					calcChecksum &= 0xFFFF;
				}

				for (int i = 0; i < fileContentsArray.Length; i++)
				{
					calcChecksum += fileContentsArray[i];
					calcChecksum &= 0xFFFF;
				}
			}
			else if (fileHeaderType == 0xAA)
			{
				// In the 0xAA layout, the 8 product mask bytes at offset 56 are XORed and added
				// first, then every byte from offset 64 on. Header bytes 0 to 55 are not summed.
				for (int i = 0; i < 8; i++)
				{
					calcChecksum += i + 0x55 ^ fileContents[i + 56];
					calcChecksum &= 0xFFFF;
				}

				for (int i = 64; i < fileContents.Length; i++)
				{
					calcChecksum += fileContents[i];
					calcChecksum &= 0xFFFF;
				}
			}
			else
			{
				// Offsets 1000 to 1008 are the same nine characters that Checksum decodes for this
				// layout.
				for (int i = 0; i < fileContents.Length; i++)
				{
					if (!(i >= 1000 && i <= 1008)) // We store the checksum, therefore we ignore it
					{
						calcChecksum += fileContents[i];
					}
				}
			}

			return calcChecksum == Checksum;
		}

		/// <summary>
		/// Builds an anchored regex from the mask by removing every underscore and appending one
		/// digit class with the underscore count. For example, "AB12__" gives ^AB12[0-9]{2}$, which
		/// matches "AB1234" but not "AB12345".
		/// </summary>
		public bool IsMatch(string serialNumber)
		{
			string pattern = "^";
			pattern += ProductMask.Replace("_", "");

			if (ProductMask.Contains("_"))
			{
				pattern += "[0-9]";
				pattern += "{" + global::System.Text.RegularExpressions.Regex.Matches(ProductMask, "_").Count + "}";
			}

			pattern += "$";

			return global::System.Text.RegularExpressions.Regex.IsMatch(serialNumber, pattern);
		}

		public bool IsUpgradeAllowed(string serialNumber)
		{
			if (!IsMatch(serialNumber))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// True only for a non-empty serial number that does not match the mask, the opposite
		/// outcome to IsUpgradeAllowed.
		/// </summary>
		public bool IsPortableAllowed(string serialNumber)
		{
			if (string.IsNullOrEmpty(serialNumber))
			{
				return false;
			}

			if (IsMatch(serialNumber))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Decoded on first read and cached while non-empty. The 000817FF layout takes 8 characters
		/// at header offset 23, 0xAA takes 8 at file offset 56, and other layouts decrypt 65
		/// characters at file offset 928.
		/// </summary>
		public string ProductMask
		{
			get
			{
				if (string.IsNullOrEmpty(productMask))
				{
					if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
					{
						productMask = ByteArray.ToIA5String(fileHeader, 23, 8);
					}
					else if (fileHeaderType == 0xAA)
					{
						productMask = ByteArray.ToIA5String(fileContents, 56, 8);
					}
					else
					{
						string input = ByteArray.ToIA5String(fileContents, 928, 65);
						productMask = ObveRix.Cryptography.String.Decrypt(input);
					}
				}

				return productMask;
			}
		}

		/// <summary>
		/// The 0xAA layout reads 14 characters from offset 33, ending just before its checksum at
		/// 47. Other layouts read 23 characters. Each result is cut at the first NUL.
		/// </summary>
		public string Comments
		{
			get
			{
				if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
				{
					return "";
				}

				if (fileHeaderType == 0xAA)
				{
					return TrimFromNullChar(ByteArray.ToIA5String(fileHeader, 33, 14));
				}

				return TrimFromNullChar(ByteArray.ToIA5String(fileHeader, 33, 23));
			}
		}

		public string Language
		{
			get
			{
				if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
				{
					return "Multi-lingual";
				}

				return TrimFromNullChar(ByteArray.ToIA5String(fileHeader, 17, 16));
			}
		}

		/// <summary>
		/// The 000817FF layout parses two digits at header offsets 13 and 16, a letter at 22 and
		/// three digits at 19. Other layouts need 'V' at byte 9, then take one digit at 10, two at
		/// 12 and a letter at 14, so "1", "23" and 'b' give (1, 23, 'b'). Without 'V' the result is
		/// null, and non-digit text makes Convert.ToByte throw FormatException.
		/// </summary>
		public FirmwareVersion FirmwareVersion
		{
			get
			{
				if (ByteArray.ToHexString(fileHeader, 0, 4) == "000817FF")
				{
					return new FirmwareVersion(Convert.ToByte(ByteArray.ToIA5String(fileHeader, 13, 2)), Convert.ToByte(ByteArray.ToIA5String(fileHeader, 16, 2)), Convert.ToChar(fileHeader[22]), Convert.ToUInt16(ByteArray.ToIA5String(fileHeader, 19, 3)));
				}

				if (fileHeader[9] == Convert.ToByte('V'))
				{
					return new FirmwareVersion(Convert.ToByte(ByteArray.ToIA5String(fileHeader, 10, 1)), Convert.ToByte(ByteArray.ToIA5String(fileHeader, 12, 2)), Convert.ToChar(fileHeader[14]));
				}

				return null;
			}
		}

		/// <summary>
		/// Reads the same 'V' layout as FirmwareVersion, but from the language header.
		/// </summary>
		public FirmwareVersion LanguagesVersion
		{
			get
			{
				if (languageHeader[9] == Convert.ToByte('V'))
				{
					return new FirmwareVersion(Convert.ToByte(ByteArray.ToIA5String(languageHeader, 10, 1)), Convert.ToByte(ByteArray.ToIA5String(languageHeader, 12, 2)), Convert.ToChar(languageHeader[14]));
				}

				return null;
			}
		}

		/// <summary>
		/// Returns the text before the first NUL, so "EN\0\0" gives "EN"; text without a NUL is
		/// returned unchanged.
		/// </summary>
		private string TrimFromNullChar(string value)
		{
			if (value.IndexOf('\0') == -1)
			{
				return value;
			}

			return value.Substring(0, value.IndexOf('\0'));
		}
	}
}
