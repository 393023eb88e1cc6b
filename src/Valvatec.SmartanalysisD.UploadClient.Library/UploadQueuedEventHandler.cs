/*
 * Handler signature for queued uploads, taking a sender and UploadRequestEventArgs.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library {
  public delegate void UploadQueuedEventHandler(object sender, UploadRequestEventArgs e);
}
