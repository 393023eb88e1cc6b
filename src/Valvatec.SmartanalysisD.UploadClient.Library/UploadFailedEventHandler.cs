/*
 * Handler signature for failed uploads, taking a sender and UploadRequestEventArgs.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library {
  public delegate void UploadFailedEventHandler(object sender, UploadRequestEventArgs e);
}
