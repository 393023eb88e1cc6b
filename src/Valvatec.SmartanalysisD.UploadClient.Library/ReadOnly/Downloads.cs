/*
 * Collects parsed tachograph downloads as IDownloadInfo items. AddDownload first inspects the raw
 * bytes to choose a vehicle unit reader or a card reader, and parses the buffer with it. It then
 * switches on the type the parsed file reports and wraps the file in a driver card, vehicle unit
 * or company card info object, which it appends to this list and returns. The overload with
 * populateDefaultRecords differs only in passing that flag to the driver card wrapper.
 */
using System;
using System.Collections.Generic;

using Valvatec.DigitalTachograph.Entities;
namespace Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly
{



	public class Downloads : List<IDownloadInfo>
	{
		public Downloads()
		{
		}

		public static Downloads NewDownloads()
		{
			return new Downloads();
		}

		/// <summary>
		/// Returns null without adding anything in two cases: the contents match none of the
		/// handled types, or the parsed file reports a type other than driver card, download file
		/// or company card. Reader failures are rethrown as ApplicationException with the original
		/// as the inner exception, and the using block disposes the reader first.
		/// </summary>
		public IDownloadInfo AddDownload(DigitalFile digitalFile, string originalFilename, int downloadDepotId, int bureauId)
		{
			// The type found here only chooses the reader; the info class is chosen later from the
			// parsed file's own TachoFileType.
			TachoFileType fileType = DigitalFile.GetSmartcardOrVUFileTypeFromContents(digitalFile.Contents);
			DigitalFile file = null;

			switch (fileType)
			{
				case TachoFileType.VehicleUnit:
				case TachoFileType.DownloadFile:
					using (VehicleUnitFileReader vuReader = new VehicleUnitFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = vuReader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				case TachoFileType.Card:
					using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = reader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				case TachoFileType.ActivityDataCard:
					// Replaces the caller's digitalFile.Contents with a copy taken from offset 2
					// for Length - 2 elements before parsing, so the caller sees the change after
					// return; for a 100-byte buffer the call gets 2 and 98.
					digitalFile.Contents = Utilities.ArrayCopyTo(digitalFile.Contents, 2, digitalFile.Contents.Length - 2);
					using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = reader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				default:
					return null;
			}



			IDownloadInfo downloadInfo = null;
			// Each handled case casts with as, so a file whose runtime class does not match the
			// reported type reaches the factory as null.
			switch (file.TachoFileType)
			{
				case TachoFileType.DriverCard:
					downloadInfo = DriverCardDownloadInfo.NewCardDownloadInfo(file as DriverCardMasterFile, originalFilename, downloadDepotId, bureauId);
					this.Add(downloadInfo);
					break;

				case TachoFileType.DownloadFile:
					downloadInfo = VuDownloadInfo.NewVuDownloadInfo(file as VUDownloadMasterFile, originalFilename, downloadDepotId, bureauId);
					this.Add(downloadInfo);
					break;

				case TachoFileType.CompanyCard:
					downloadInfo = CompanyCardDownloadInfo.NewCompanyCardDownloadInfo(file as CompanyCardMasterFile, originalFilename, downloadDepotId, bureauId);
					this.Add(downloadInfo);
					break;
			}

			return downloadInfo;
		}


		/// <summary>
		/// Detects and parses the same way as the overload above. populateDefaultRecords reaches
		/// only the driver card factory, where false skips building daily records, shifts and tacho
		/// records when the master file is assigned.
		/// </summary>
		public IDownloadInfo AddDownload(DigitalFile digitalFile, string originalFilename, int downloadDepotId, int bureauId, Boolean populateDefaultRecords)
		{
			TachoFileType fileType = DigitalFile.GetSmartcardOrVUFileTypeFromContents(digitalFile.Contents);
			DigitalFile file = null;

			switch (fileType)
			{
				case TachoFileType.VehicleUnit:
				case TachoFileType.DownloadFile:
					using (VehicleUnitFileReader vuReader = new VehicleUnitFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = vuReader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				case TachoFileType.Card:
					using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = reader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				case TachoFileType.ActivityDataCard:
					// As in the first overload, this overwrites the caller's buffer with the
					// shortened copy.
					digitalFile.Contents = Utilities.ArrayCopyTo(digitalFile.Contents, 2, digitalFile.Contents.Length - 2);
					using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = digitalFile.Contents }))
					{
						try
						{
							file = reader.Read();
						}
						catch (Exception ex)
						{
							throw new ApplicationException("Failed to read the digital file; see exception for details.", ex);
						}
					}
					break;

				default:
					return null;
			}



			IDownloadInfo downloadInfo = null;
			switch (file.TachoFileType)
			{
				case TachoFileType.DriverCard:
					downloadInfo = DriverCardDownloadInfo.NewCardDownloadInfo(file as DriverCardMasterFile, originalFilename, downloadDepotId, bureauId, populateDefaultRecords);
					this.Add(downloadInfo);
					break;

				case TachoFileType.DownloadFile:
					downloadInfo = VuDownloadInfo.NewVuDownloadInfo(file as VUDownloadMasterFile, originalFilename, downloadDepotId, bureauId);
					this.Add(downloadInfo);
					break;

				case TachoFileType.CompanyCard:
					downloadInfo = CompanyCardDownloadInfo.NewCompanyCardDownloadInfo(file as CompanyCardMasterFile, originalFilename, downloadDepotId, bureauId);
					this.Add(downloadInfo);
					break;
			}

			return downloadInfo;
		}
	}
}
