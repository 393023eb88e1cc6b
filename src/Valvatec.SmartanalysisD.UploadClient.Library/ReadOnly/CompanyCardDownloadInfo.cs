/*
 * Holds one company card download: the parsed CompanyCardMasterFile, the source file name, and the
 * depot and bureau ids it belongs to. Downloads creates it through NewCompanyCardDownloadInfo when
 * a parsed file reports the company card type. FileType always returns the company card label from
 * resources.
 */
using System;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.Library.Properties;

namespace Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly
{



	public class CompanyCardDownloadInfo : IDownloadInfo
	{
		private string _originalFilename = string.Empty;
		private CompanyCardMasterFile _masterFile;

		public DateTime DownloadTimestampUtc { get; set; }

		public int DownloadDepotId { get; set; }

		public int BureauId { get; set; }

		public CompanyCardMasterFile CompanyCardMasterFile
		{
			get
			{
				return _masterFile;
			}
			set
			{
				_masterFile = value;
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
				return Resources.LABEL_FILETYPE_COMPANYCARD;
			}
		}

		/// <summary>
		/// Sets only the listed properties through the initializer, so DownloadTimestampUtc keeps
		/// default(DateTime) unless a caller assigns it.
		/// </summary>
		public static CompanyCardDownloadInfo NewCompanyCardDownloadInfo(CompanyCardMasterFile masterFile, string originalFilename, int downloadDepotId, int bureauId)
		{
			return new CompanyCardDownloadInfo()
			{
				OriginalFilename = originalFilename,
				DownloadDepotId = downloadDepotId,
				BureauId = bureauId,
				CompanyCardMasterFile = masterFile
			};
		}
	}
}
