/*
 * Holds one vehicle unit download: the parsed VUDownloadMasterFile, the source file name, and the
 * depot and bureau ids. Downloads creates it through NewVuDownloadInfo when the parsed file
 * reports the download file type. FileType always returns the vehicle unit label from resources.
 */
using System;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.Library.Properties;

namespace Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly
{



	public class VuDownloadInfo : IDownloadInfo
	{
		private string _originalFilename = string.Empty;
		private VUDownloadMasterFile _vuMasterFile;

		public DateTime DownloadTimestampUtc { get; set; }

		public int DownloadDepotId { get; set; }

		public int BureauId { get; set; }

		public VUDownloadMasterFile VuMasterFile
		{
			get
			{
				return _vuMasterFile;
			}
			set
			{
				_vuMasterFile = value;
			}
		}

		public string OriginalFilename //of the download
		{
			get
			{
				return _originalFilename;
			}
			set
			{
				_originalFilename = value;
			}
		}

		public string FileType
		{
			get
			{
				return Resources.LABEL_FILETYPE_VU;
			}
		}

		/// <summary>
		/// Leaves DownloadTimestampUtc at default(DateTime); only the listed properties are set.
		/// </summary>
		public static VuDownloadInfo NewVuDownloadInfo(VUDownloadMasterFile vuMasterFile, string originalFilename, int downloadDepotId, int bureauId)
		{
			return new VuDownloadInfo()
			{
				OriginalFilename = originalFilename,
				DownloadDepotId = downloadDepotId,
				BureauId = bureauId,
				VuMasterFile = vuMasterFile
			};
		}
	}
}
