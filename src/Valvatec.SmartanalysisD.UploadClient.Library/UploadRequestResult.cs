/*
 * Outcome values for an upload request, covering enqueue, dispatch, upload and expiry.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library
{
    public enum UploadRequestResult
    {
        EnqueuedSucceeded,
        DispatchSucceeded,
        DispatchFailed,
        Expired,
        UploadSucceeded,
        UploadFailed,
    }
}
