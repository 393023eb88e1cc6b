// Stand-in for the Smart Client Disconnected Service Agent block: a queued request, its offline
// behaviour, the callbacks named in it and the queue and dispatch events. The requests are
// serializable, so a queue can keep them across a restart.
using System;

namespace Microsoft.Practices.SmartClient.DisconnectedAgent
{
    [Serializable]
    public class Request
    {
        private Guid requestId = Guid.NewGuid();

        public Guid RequestId
        {
            get { return requestId; }
        }

        public string MethodName { get; set; }

        public OfflineBehavior Behavior { get; set; }

        public object[] CallParameters { get; set; }

        public Type OnlineProxyType { get; set; }

        public string Endpoint { get; set; }
    }

    [Serializable]
    public class OfflineBehavior
    {
        public CommandCallback ReturnCallback { get; set; }

        public CommandCallback ExceptionCallback { get; set; }

        public int MaxRetries { get; set; }

        public int Stamps { get; set; }

        public DateTime? Expiration { get; set; }

        public Type ProxyFactoryType { get; set; }
    }

    /// <summary>
    /// Names a method of a type; it is invoked on a new instance of that type.
    /// </summary>
    [Serializable]
    public class CommandCallback
    {
        public CommandCallback(Type targetType, string targetMethodName)
        {
            TargetType = targetType;
            TargetMethodName = targetMethodName;
        }

        public Type TargetType { get; private set; }

        public string TargetMethodName { get; private set; }

        public object Invoke(params object[] arguments)
        {
            object target = Activator.CreateInstance(TargetType);
            try
            {
                return TargetType.GetMethod(TargetMethodName).Invoke(target, arguments);
            }
            catch (System.Reflection.TargetInvocationException ex)
            {
                throw ex.InnerException;
            }
        }
    }

    public enum OnExceptionAction
    {
        Dismiss,
        Retry
    }

    public enum DispatchResult
    {
        Succeeded,
        Failed,
        Expired
    }

    public interface IRequestQueue
    {
        event EventHandler<RequestEnqueuedEventArgs> RequestEnqueued;

        void Enqueue(Request request);

        int GetCount();
    }

    public class RequestEnqueuedEventArgs : EventArgs
    {
        public RequestEnqueuedEventArgs(Request request)
        {
            Request = request;
        }

        public Request Request { get; private set; }
    }

    public class RequestDispatchedEventArgs : EventArgs
    {
        public RequestDispatchedEventArgs(Request request, DispatchResult result)
        {
            Request = request;
            Result = result;
        }

        public Request Request { get; private set; }

        public DispatchResult Result { get; private set; }
    }
}
