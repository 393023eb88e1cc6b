/*
 * Handler signature for dispatched uploads, taking a sender and UploadRequestEventArgs.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library {
  public delegate void UploadDispatchedEventHandler(object sender, UploadRequestEventArgs e);
}
