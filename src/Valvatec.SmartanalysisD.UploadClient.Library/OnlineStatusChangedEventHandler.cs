/*
 * Handler signature for online status changes, taking a sender and OnlineStatusChangedEventArgs.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library
{
    public delegate void OnlineStatusChangedEventHandler(object sender, OnlineStatusChangedEventArgs e);
}
