/*
 * Holds the event data for three kinds of notifications: the outcome of an upload request, a
 * change in online status, and a change of location. The upload-request arguments are serializable
 * and fixed at construction, while the other two are set through public setters after creation.
 */
using System;

namespace Valvatec.SmartanalysisD.UploadClient.Library
{
    /// <summary>
    /// Summary Description for UploadRequestEventArgs
    /// </summary>
    [Serializable]
    public class UploadRequestEventArgs : EventArgs
    {
        /// <summary>
        /// Each field is assigned once in the constructor and only exposed through getters, so
        /// handlers cannot change the values.
        /// </summary>
        private Guid _requestId;
        private UploadRequestResult _requestResult;
        private string _requestResultDescription;
        /// <summary>
        /// Stored as passed and not checked, so a zero or negative count reaches handlers
        /// unchanged.
        /// </summary>
        private int _requestQueueLength;

        /// <summary>
        /// UploadRequestEventArgs
        /// </summary>
        /// <param name="id"></param>
        public UploadRequestEventArgs(Guid id, 
            UploadRequestResult requestResult, 
            string requestResultDescription, 
            int requestQueueLength)
        {
            _requestId = id;
            _requestResult = requestResult;
            _requestResultDescription = requestResultDescription;
            _requestQueueLength = requestQueueLength;
        }

        /// <summary>
        /// Request id
        /// </summary>
        public Guid RequestId
        {
            get { return _requestId; }
        }

        /// <summary>
        /// Request result
        /// </summary>
        public UploadRequestResult UploadRequestResult
        {
            get { return _requestResult; }
        }

        /// <summary>
        /// Returns the description exactly as given to the constructor, which may be null.
        /// </summary>
        public string RequestResultDescription
        {
            get { return _requestResultDescription; }
        }

        /// <summary>
        /// Lengte van de queue waarin upload requests worden opgeslagen
        /// </summary>
        public int RequestQueueLength
        {
            get { return _requestQueueLength; }
        }
    }

    public class OnlineStatusChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Stays false until a handler or raiser sets IsOnline, because the class declares no
        /// constructor.
        /// </summary>
        private bool  _isOnline;

        public bool IsOnline
        {
            get { return _isOnline; }
            set { _isOnline = value; }
        }
    }

    public class LocationChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Without a constructor, LocationId reads 0 and LocationName reads null until assigned.
        /// </summary>
        public int LocationId { get; set; }
        public string LocationName { get; set; }
    }
}
