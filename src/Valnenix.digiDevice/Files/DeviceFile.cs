using System.IO;
using Valnenix.System;

namespace Valnenix.digiDevice.Files
{
	/// <summary>
	/// A file on the computer that can be uploaded to a device; its type is told from its contents.
	/// </summary>
	public class DeviceFile
	{
		private readonly string filename;
		private Firmware firmware;

		public DeviceFile(string filename)
		{
			this.filename = filename;
			byte[] start = new byte[9];
			using (FileStream stream = File.OpenRead(filename))
			{
				Length = (int)stream.Length;
				stream.Read(start, 0, start.Length);
			}

			// Firmware images carry 0xAA at byte 8 or start with 00 08 17 FF; tachograph data files
			// start with the tag of EF ICC (cards) or the 0x76 answer of a VU download.
			if (start[8] == 0xAA || ByteArray.ToHexString(start, 0, 4) == "000817FF")
				Type = Types.UpgradeFirmware;
			else if (start[0] == 0x00 && start[1] == 0x02)
				Type = Types.DriverCard;
			else if (start[0] == 0x76)
				Type = Types.VehicleUnit;
			else
				Type = Types.Custom;
		}

		public Types Type { get; private set; }

		public int Length { get; private set; }

		public Firmware Firmware
		{
			get
			{
				if (firmware == null && (Type == Types.UpgradeFirmware || Type == Types.PortableFirmware))
					firmware = new Firmware(filename);
				return firmware;
			}
		}

		/// <summary>
		/// The 60-byte header a device keeps with the file: a firmware's own header, or the file's
		/// write time, its type and its name.
		/// </summary>
		public byte[] GetDeviceFileHeader()
		{
			if (Firmware != null)
				return Firmware.GetDeviceFileHeader();
			ByteArray header = new ByteArray(60);
			header.SetRange(0, ByteArray.FromTimeReal((TimeReal)File.GetLastWriteTime(filename)));
			header[4] = (byte)Type;
			header.SetRange(5, TachographEncoding.GetEncoding(1).GetBytes(StringHelper.Left(Path.GetFileName(filename), 55)));
			return header.ToBytes();
		}
	}
}
