using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// A vehicle unit download: a sequence of TREP blocks (76 01..05 Gen1, 76 21..25 Gen2,
	/// 76 31..35 Gen2 version 2). The vehicle is taken from the Overview block at the start.
	/// </summary>
	public class VUDownloadMasterFile : MasterFile
	{
		internal VUDownloadMasterFile(byte[] contents)
		{
			Contents = contents;
			Generation = GetGeneration(contents[1]);
			int offset = 2;
			if (Generation == GenerationEnum.GenerationOne)
			{
				// Member state and VU certificates, 194 bytes each, then VIN and registration.
				offset += 2 * 194;
				VehicleIdentificationNumber = TachoData.ReadIA5(contents, offset, 17);
				VehicleRegistrationNumber = new VehicleRegistrationIdentification(contents[offset + 17],
					TachoData.ReadCodePageString(contents, offset + 18, 14));
				return;
			}
			// Gen2 data come as record arrays: type (1), record size (2), number of records (2).
			for (int array = 0; array < 2; array++)
			{
				offset += 5 + TachoData.ReadInt(contents, offset + 1, 2) * TachoData.ReadInt(contents, offset + 3, 2);
			}
			VehicleIdentificationNumber = TachoData.ReadIA5(contents, offset + 5, 17);
			offset += 5 + 17;
			// VehicleRegistrationIdentification (nation + number, 15 bytes) or, from Gen2
			// version 2, VehicleRegistrationNumber alone (14 bytes).
			bool withNation = TachoData.ReadInt(contents, offset + 1, 2) == 15;
			VehicleRegistrationNumber = new VehicleRegistrationIdentification(withNation ? contents[offset + 5] : 0,
				TachoData.ReadCodePageString(contents, offset + (withNation ? 6 : 5), 14));
		}

		public override TachoFileType TachoFileType
		{
			get { return TachoFileType.DownloadFile; }
		}

		public GenerationEnum Generation { get; private set; }

		public string VehicleIdentificationNumber { get; private set; }

		public VehicleRegistrationIdentification VehicleRegistrationNumber { get; private set; }

		/// <summary>
		/// The generation a TREP value belongs to; NotInitialised when it is no VU TREP.
		/// </summary>
		internal static GenerationEnum GetGeneration(byte trep)
		{
			if (trep >= 0x01 && trep <= 0x05)
			{
				return GenerationEnum.GenerationOne;
			}
			if ((trep >= 0x21 && trep <= 0x25) || (trep >= 0x31 && trep <= 0x35))
			{
				return GenerationEnum.GenerationTwo;
			}
			return GenerationEnum.NotInitialised;
		}
	}
}
