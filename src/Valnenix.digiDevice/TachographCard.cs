using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A tachograph card in a reader, spoken to with the APDUs of the tachograph standard through
	/// the reader's card command. Files are read in the downloaded-file form: tag (file ID and
	/// appendix: 0 data of generation 1, 2 data of generation 2), 16-bit length, data.
	/// </summary>
	internal class TachographCard
	{
		private static readonly byte[] TachographAid_G1 = { 0xFF, 0x54, 0x41, 0x43, 0x48, 0x4F };
		private static readonly byte[] TachographAid_G2 = { 0xFF, 0x53, 0x4D, 0x52, 0x44, 0x54 };

		private readonly ConnectionBase connection;
		private byte appendix;

		public TachographCard(ConnectionBase connection)
		{
			this.connection = connection;
		}

		public event DataEventHandler DataReceived;

		public byte[] ATR()
		{
			return connection.ExecuteCommand(Protocol.CardReset());
		}

		public byte[] GetICC()
		{
			return ReadEF(0x0002);
		}

		public byte[] GetIC()
		{
			return ReadEF(0x0005);
		}

		public bool SelectDFTachograph_G1()
		{
			return SelectDF(TachographAid_G1, 0);
		}

		public bool SelectDFTachograph_G2()
		{
			return SelectDF(TachographAid_G2, 2);
		}

		/// <summary>
		/// A directory that the card lacks leaves the one selected before, and the appendix of its files.
		/// </summary>
		private bool SelectDF(byte[] aid, byte generationAppendix)
		{
			bool selected = Select(0x04, aid);
			if (selected)
				appendix = generationAppendix;
			return selected;
		}

		/// <summary>
		/// The first byte of EF Application_Identification.
		/// </summary>
		public EquipmentType GetTachographCardType()
		{
			byte[] file = ReadData(0x0501);
			return file.Length > 0 ? (EquipmentType)file[0] : (EquipmentType)0xFF;
		}

		/// <summary>
		/// Sends an APDU and returns the response with its two status bytes.
		/// </summary>
		private byte[] Transmit(byte[] apdu)
		{
			byte[] response = connection.ExecuteCommand(Protocol.CardCommand(apdu));
			DataEventHandler handler = DataReceived;
			if (handler != null)
				handler(this, new DataEventArgs(response));
			return response;
		}

		private static bool IsOK(byte[] response)
		{
			return response.Length >= 2 && response[response.Length - 2] == 0x90 && response[response.Length - 1] == 0x00;
		}

		private bool Select(byte p1, byte[] id)
		{
			return IsOK(Transmit(ByteArray.Concat(new byte[] { 0x00, 0xA4, p1, 0x0C, (byte)id.Length }, id)));
		}

		/// <summary>
		/// The contents of an elementary file of the selected directory, or none when it is absent.
		/// </summary>
		internal byte[] ReadData(ushort fileID)
		{
			ByteArray data = new ByteArray(0);
			if (!Select(0x02, ByteArray.FromUInt16(fileID)))
				return data.ToBytes();
			while (data.Length < 0x8000)
			{
				byte[] response = ReadBinary(data.Length, 0xFF);
				// Wrong length: fewer bytes are left than asked for, so the most the card gives is searched for.
				if (response.Length == 2 && response[0] == 0x67 && response[1] == 0x00)
				{
					int left = 0;
					for (int step = 0x80; step > 0; step >>= 1)
						if (IsOK(ReadBinary(data.Length, left + step)))
							left += step;
					response = ReadBinary(data.Length, left);
				}
				if (!IsOK(response) || response.Length == 2)
					break;
				data.Append(response, response.Length - 2);
				if (response.Length - 2 < 0xFF)
					break;
			}
			return data.ToBytes();
		}

		private byte[] ReadBinary(int offset, int length)
		{
			return Transmit(new byte[] { 0x00, 0xB0, (byte)(offset >> 8), (byte)offset, (byte)length });
		}

		/// <summary>
		/// An elementary file as a downloaded file holds it; nothing when the card lacks it.
		/// </summary>
		internal byte[] ReadEF(ushort fileID)
		{
			byte[] data = ReadData(fileID);
			if (data.Length == 0)
				return data;
			return ByteArray.Concat(ByteArray.FromUInt16(fileID), new byte[] { appendix }, ByteArray.FromUInt16((ushort)data.Length), data);
		}

		internal void UpdateEF(ushort fileID, byte[] data)
		{
			if (!Select(0x02, ByteArray.FromUInt16(fileID)) || !IsOK(Transmit(ByteArray.Concat(new byte[] { 0x00, 0xD6, 0x00, 0x00, (byte)data.Length }, data))))
				throw new SmartCardException(Properties.Resources.CardWriteNotSupported);
		}
	}

	/// <summary>
	/// Card holder names of EF Identification.
	/// </summary>
	public class CardIdentification
	{
		public string cardHolderSurname = "";
		public string cardHolderFirstNames = "";
		public string companyName = "";
	}

	public class ApplicationIdentification
	{
		public string cardStructureVersion = "";
	}

	/// <summary>
	/// The application of a tachograph card: its files, read one by one.
	/// </summary>
	internal abstract class TachographCardApplication
	{
		protected readonly TachographCard card;
		private byte[] applicationIdentification = new byte[0];

		protected TachographCardApplication(TachographCard card)
		{
			this.card = card;
			Identification = new CardIdentification();
			ApplicationIdentification_G2 = new ApplicationIdentification();
		}

		public CardIdentification Identification { get; private set; }
		public ApplicationIdentification ApplicationIdentification_G2 { get; private set; }

		/// <summary>
		/// Bytes the card's files take, estimated from its application identification.
		/// </summary>
		public virtual int CardSize
		{
			get { return 4096 + applicationIdentification.Length * 256; }
		}

		protected byte[] ApplicationIdentificationData
		{
			get { return applicationIdentification; }
		}

		public byte[] GetEFApplicationIdentification_G1() { return ReadApplicationIdentification(); }
		public byte[] GetEFApplicationIdentification_G2()
		{
			byte[] file = card.ReadEF(0x0501);
			if (file.Length >= 8)
				ApplicationIdentification_G2.cardStructureVersion = ByteArray.ToHexString(file, 6, 2);
			return file;
		}
		public byte[] GetEFCardCertificate_G1() { return card.ReadEF(0xC100); }
		public byte[] GetEFCACertificate_G1() { return card.ReadEF(0xC108); }
		public byte[] GetEFCACertificate_G2() { return card.ReadEF(0xC108); }
		public byte[] GetEFLinkCertificate_G2() { return card.ReadEF(0xC109); }
		public byte[] GetEFIdentification_G1() { return ReadIdentification(); }
		public byte[] GetEFIdentification_G2() { return ReadIdentification(); }

		private byte[] ReadApplicationIdentification()
		{
			byte[] file = card.ReadEF(0x0501);
			applicationIdentification = file.Length > 5 ? ByteArray.Subbyte(file, 5, file.Length - 5) : file;
			return file;
		}

		/// <summary>
		/// EF Identification: 65 bytes of card identification, then the holder's names (code-page
		/// strings of 36 bytes), or the company's name.
		/// </summary>
		private byte[] ReadIdentification()
		{
			byte[] file = card.ReadEF(0x0520);
			if (file.Length >= 5 + 65 + 72)
			{
				Identification.cardHolderSurname = ByteArray.ToString(file, 70, 36);
				Identification.cardHolderFirstNames = ByteArray.ToString(file, 106, 36);
				Identification.companyName = Identification.cardHolderSurname;
			}
			return file;
		}
	}

	/// <summary>
	/// Driver card; workshop cards hold the same files and their calibrations.
	/// </summary>
	internal class DriverCard : TachographCardApplication
	{
		public DriverCard(TachographCard card)
			: base(card)
		{
		}

		/// <summary>
		/// From the application identification: the activity structure and the records of vehicles,
		/// places, events and faults.
		/// </summary>
		public override int CardSize
		{
			get
			{
				byte[] id = ApplicationIdentificationData;
				if (id.Length < 10)
					return base.CardSize;
				return 4096 + ByteArray.ToUInt16(id, 5) + ByteArray.ToUInt16(id, 7) * 31 + id[9] * 10 + id[3] * 6 * 24 + id[4] * 2 * 24;
			}
		}

		public byte[] GetEFApplicationIdentification_G2v2() { return card.ReadEF(0x0525); }
		public byte[] GetEFCardSignCertificate_G2() { return card.ReadEF(0xC101); }
		public byte[] GetEFCardDownload_G1() { return card.ReadEF(0x050E); }
		public byte[] GetEFCardDownload_G2() { return card.ReadEF(0x050E); }
		public byte[] GetEFControlActivityData_G1() { return card.ReadEF(0x0508); }
		public byte[] GetEFControlActivityData_G2() { return card.ReadEF(0x0508); }
		public byte[] GetEFCurrentUsage_G1() { return card.ReadEF(0x0507); }
		public byte[] GetEFCurrentUsage_G2() { return card.ReadEF(0x0507); }
		public byte[] GetEFDriverActivityData_G1() { return card.ReadEF(0x0504); }
		public byte[] GetEFDriverActivityData_G2() { return card.ReadEF(0x0504); }
		public byte[] GetEFDrivingLicenceInfo_G1() { return card.ReadEF(0x0521); }
		public byte[] GetEFDrivingLicenceInfo_G2() { return card.ReadEF(0x0521); }
		public byte[] GetEFEventsData_G1() { return card.ReadEF(0x0502); }
		public byte[] GetEFEventsData_G2() { return card.ReadEF(0x0502); }
		public byte[] GetEFFaultsData_G1() { return card.ReadEF(0x0503); }
		public byte[] GetEFFaultsData_G2() { return card.ReadEF(0x0503); }
		public byte[] GetEFPlaces_G1() { return card.ReadEF(0x0506); }
		public byte[] GetEFPlaces_G2() { return card.ReadEF(0x0506); }
		public byte[] GetEFSpecificConditions_G1() { return card.ReadEF(0x0522); }
		public byte[] GetEFSpecificConditions_G2() { return card.ReadEF(0x0522); }
		public byte[] GetEFVehiclesUsed_G1() { return card.ReadEF(0x0505); }
		public byte[] GetEFVehiclesUsed_G2() { return card.ReadEF(0x0505); }
		public byte[] GetEFVehicleUnitsUsed_G2() { return card.ReadEF(0x0523); }
		public byte[] GetEFGNSSPlaces_G2() { return card.ReadEF(0x0524); }
		public byte[] GetEFPlacesAuthentication() { return card.ReadEF(0x0526); }
		public byte[] GetEFGNSSPlacesAuthentication() { return card.ReadEF(0x0527); }
		public byte[] GetEFBorderCrossing() { return card.ReadEF(0x0528); }
		public byte[] GetEFLoadUnloadOperations() { return card.ReadEF(0x0529); }
		public byte[] GetEFLoadTypeEntries() { return card.ReadEF(0x0530); }

		public void WriteEFCardDownload(byte[] data)
		{
			card.UpdateEF(0x050E, data);
		}
	}

	internal class WorkshopCard : DriverCard
	{
		public WorkshopCard(TachographCard card)
			: base(card)
		{
		}

		public byte[] GetEFCalibration_G1() { return card.ReadEF(0x050A); }
		public byte[] GetEFCalibration_G2() { return card.ReadEF(0x050A); }
		public byte[] GetEFCalibrationAdditionalData() { return card.ReadEF(0x0531); }
	}

	internal class ControlCard : TachographCardApplication
	{
		public ControlCard(TachographCard card)
			: base(card)
		{
		}

		public byte[] GetEFControllerActivityData_G1() { return card.ReadEF(0x050C); }
		public byte[] GetEFControllerActivityData_G2() { return card.ReadEF(0x050C); }
	}

	internal class CompanyCard : TachographCardApplication
	{
		public CompanyCard(TachographCard card)
			: base(card)
		{
		}

		public byte[] GetEFCompanyActivityData_G1() { return card.ReadEF(0x050D); }
		public byte[] GetEFCompanyActivityData_G2() { return card.ReadEF(0x050D); }
	}
}
