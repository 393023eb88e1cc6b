/*
 * Handler signature for completed uploads, taking a sender and UploadRequestEventArgs.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library {
  public delegate void UploadCompletedEventHandler(object sender, UploadRequestEventArgs e);
}
