/*
 * Declares a four-value download status enum and a metadata interface describing a downloaded
 * file.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly {
	using System;

  public enum DownloadStatus
  	{
      ReadyToQueue,
      Success,
      Failure,
      Queued,
    }

	public interface IDownloadInfo {
		#region IDownloadInfo Members
		DateTime DownloadTimestampUtc { get; set; }

		int DownloadDepotId { get; set; }
		int BureauId { get; set; }

		string OriginalFilename { get; set; }
		/// <summary>
		/// Only a getter is declared, so implementations decide this value.
		/// </summary>
		string FileType { get; }

		#endregion
	}
}
