/*
 * A background thread wakes when a request is queued, when the connection status changes, or every
 * 10 seconds. While connected, it hands each pending request to Dispatch. Dispatch builds the
 * request's proxy factory and calls the online proxy. Depending on the outcome, it removes the
 * row, counts a retry or moves the row to the dead letters, and then raises RequestDispatched.
 * Nothing is sent until StartAutomaticDispatch is called.
 */
using System;
using System.Diagnostics;
using System.Threading;
using Microsoft.Practices.SmartClient.ConnectionMonitor;
using Microsoft.Practices.SmartClient.DisconnectedAgent;

namespace Valvatec.SmartClient.DisconnectedAgent
{
	/// <summary>
	/// Dispatches the queued requests, oldest first, while the connection monitor reports the
	/// network as connected. A request past its expiration or dismissed by its exception callback
	/// goes to the dead letters; RequeueDeadLetterRequests puts them back in the queue.
	/// </summary>
	public class ExtendedRequestManager
	{
		// Managers of one process can share a queue; one dispatch at a time keeps a request from
		// being sent twice.
		private static readonly object DispatchLock = new object();
		/// <summary>
		/// The longest wait between passes, so retried requests are attempted again even when no
		/// event arrives.
		/// </summary>
		private static readonly TimeSpan DispatchInterval = TimeSpan.FromSeconds(10);

		private readonly ExtendedDatabaseRequestQueue _requestQueue;
		private readonly IProxyAttributes _proxyAttributes;
		private readonly ConnectionMonitor _connectionMonitor;
		/// <summary>
		/// Auto-reset: several Sets before the thread waits collapse into a single wake-up.
		/// </summary>
		private readonly AutoResetEvent _dispatchSignal = new AutoResetEvent(false);
		private Thread _dispatchThread;
		private volatile bool _dispatchStopped;

		public event EventHandler<RequestDispatchedEventArgs> RequestDispatched;

		public ExtendedRequestManager(ExtendedDatabaseRequestQueue requestQueue, IProxyAttributes proxyAttributes, ConnectionMonitor connectionMonitor)
		{
			_requestQueue = requestQueue;
			_proxyAttributes = proxyAttributes;
			_connectionMonitor = connectionMonitor;

			// Either event ends the current wait early, so new work or a regained connection is
			// handled at once.
			_requestQueue.RequestEnqueued += delegate { _dispatchSignal.Set(); };
			_connectionMonitor.Connections.ConnectionStatusChanged += delegate { _dispatchSignal.Set(); };
		}

		public IRequestQueue RequestQueue
		{
			get { return _requestQueue; }
		}

		public void StartAutomaticDispatch()
		{
			// A second call does nothing. Because the stop flag is never cleared, this instance
			// cannot dispatch again after StopAutomaticDispatch.
			if (_dispatchThread != null)
			{
				return;
			}
			_dispatchThread = new Thread(DispatchLoop) { IsBackground = true, Name = "Request dispatch" };
			_dispatchThread.Start();
		}

		public void StopAutomaticDispatch()
		{
			// The Set cuts a wait short, but a pass that is already running finishes before the
			// flag is checked.
			_dispatchStopped = true;
			_dispatchSignal.Set();
		}

		public void RequeueDeadLetterRequests()
		{
			_requestQueue.RequeueDeadLetters();
		}

		private void DispatchLoop()
		{
			while (!_dispatchStopped)
			{
				if (_connectionMonitor.IsConnected)
				{
					try
					{
						DispatchPendingRequests();
					}
					catch (Exception ex)
					{
						// Any failure, such as a database error, is traced, and the next pass
						// tries again.
						Trace.WriteLine("Request dispatch failed: " + ex);
					}
				}
				_dispatchSignal.WaitOne(DispatchInterval);
			}
		}

		private void DispatchPendingRequests()
		{
			lock (DispatchLock)
			{
				foreach (QueuedRequest queued in _requestQueue.GetPending())
				{
					// The connection is checked again before each request, so a lost connection
					// ends the pass and the remaining requests stay queued in order.
					if (!_connectionMonitor.IsConnected)
					{
						return;
					}
					Dispatch(queued);
				}
			}
		}

		private void Dispatch(QueuedRequest queued)
		{
			Request request = queued.Request;
			OfflineBehavior behavior = request.Behavior;

			// Expiration is compared with local time.
			if (behavior.Expiration.HasValue && DateTime.Now > behavior.Expiration.Value)
			{
				_requestQueue.MoveToDeadLetter(request.RequestId);
				OnRequestDispatched(request, DispatchResult.Expired);
				return;
			}

			object result;
			try
			{
				// The factory type must have a parameterless constructor and implement
				// IRequestProxyFactory; a failure while creating it is handled below like a failed
				// call.
				result = ((IRequestProxyFactory)Activator.CreateInstance(behavior.ProxyFactoryType)).CallOnlineProxy(request, _proxyAttributes);
			}
			catch (Exception ex)
			{
				// With no callback, or when the callback throws, the request is dismissed.
				OnExceptionAction action = OnExceptionAction.Dismiss;
				if (behavior.ExceptionCallback != null)
				{
					try
					{
						action = (OnExceptionAction)behavior.ExceptionCallback.Invoke(request, ex);
					}
					catch (Exception callbackException)
					{
						Trace.WriteLine("Exception callback failed: " + callbackException);
					}
				}

				// Example: with MaxRetries 3, a failure at Retries 2 records 3 and the request
				// stays queued; a failure at 3 moves it to the dead letters. A retry is attempted
				// on the next pass, not in this one.
				if (action == OnExceptionAction.Retry && queued.Retries < behavior.MaxRetries)
				{
					_requestQueue.SetRetries(request.RequestId, queued.Retries + 1);
				}
				else
				{
					_requestQueue.MoveToDeadLetter(request.RequestId);
				}
				OnRequestDispatched(request, DispatchResult.Failed);
				return;
			}

			// The row is removed before the return callback runs, so a failing callback cannot
			// cause the request to be sent again.
			_requestQueue.Remove(request.RequestId);
			OnRequestDispatched(request, DispatchResult.Succeeded);
			if (behavior.ReturnCallback != null)
			{
				try
				{
					behavior.ReturnCallback.Invoke(request, request.CallParameters, result);
				}
				catch (Exception callbackException)
				{
					Trace.WriteLine("Return callback failed: " + callbackException);
				}
			}
		}

		private void OnRequestDispatched(Request request, DispatchResult result)
		{
			// Handlers run on the dispatch thread, and an exception they throw ends the current
			// pass.
			EventHandler<RequestDispatchedEventArgs> handler = RequestDispatched;
			if (handler != null)
			{
				handler(this, new RequestDispatchedEventArgs(request, result));
			}
		}
	}
}
