namespace Valvatec.SmartanalysisD.UploadClient.Library.DSA.DigitalSmartManagerServiceClient
{
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using System;
using Microsoft.Practices.SmartClient.DisconnectedAgent;

/// <summary>
/// Carries the queued Request, whose RequestId pairs this result with the Guid returned by
/// Agent.QueueSmartcardUpload, along with the service result.
/// </summary>
public class QueueSmartcardUploadReturnEventArgs : EventArgs
    {
		private Request request;
		private QueueUploadResult result;
		
        /// <summary>
        /// The result may be whatever the dispatcher passed in, including null. It is stored as is.
        /// </summary>
        public QueueSmartcardUploadReturnEventArgs(Request request, QueueUploadResult uploadResult)
		{
			this.request = request;
			this.result = uploadResult;
		}
		
		public Request Request
		{
			get
			{
				return request;
			}
		}
		
		public QueueUploadResult QueueUploadResult
		{
			get
			{
				return result;
			}
		}
    }
/// <summary>
/// Has the same shape as the smart-card event args but is a distinct type, so a handler can
/// subscribe to VU upload results separately.
/// </summary>
public class QueueVUUploadReturnEventArgs : EventArgs
    {
		private Request request;
		private QueueUploadResult result;
		
        public QueueVUUploadReturnEventArgs(Request request, QueueUploadResult uploadResult)
		{
			this.request = request;
			this.result = uploadResult;
		}
		
		public Request Request
		{
			get
			{
				return request;
			}
		}
		
		public QueueUploadResult QueueUploadResult
		{
			get
			{
				return result;
			}
		}
    }
/// <summary>
/// Lets event subscribers see a failed queued call and choose what the queue does next by setting
/// ExceptionAction.
/// </summary>
public class RequestExceptionEventArgs : EventArgs
    {
		private Request request;
		private Exception exception;
		private OnExceptionAction exceptionAction;
		
		/// <summary>
		/// The setter is the only way a handler changes the outcome. The OnExceptionAction getter
		/// below reads the same field.
		/// </summary>
		public OnExceptionAction ExceptionAction
		{
			get
			{
				return exceptionAction;
			}
			set
			{
				exceptionAction = value;
			}
		}
		
        /// <summary>
        /// The initial action is whatever default the raising callback chose. Handlers see it and
        /// may keep it.
        /// </summary>
        public RequestExceptionEventArgs(Request request, Exception exception, OnExceptionAction exceptionAction)
		{
			this.request = request;
			this.exception = exception;
			this.exceptionAction = exceptionAction;
		}
		
		public Exception Exception
		{
			get
			{
				return exception;
			}
		}
		
		public Request Request
		{
			get
			{
				return request;
			}
		}
		
		/// <summary>
		/// Read-only view of the same field as ExceptionAction, used by the callback after the
		/// handlers have run.
		/// </summary>
		public OnExceptionAction OnExceptionAction
		{
			get
			{
				return exceptionAction;
			}
		}

    }
/// <summary>
/// The queue dispatcher resolves the callbacks by method name and invokes them. Results reach the
/// application only through the static events, so subscriptions live for the whole process and are
/// shared by every request until they are removed.
/// </summary>
public class Callback : CallbackBase
{
    /// Occurs when a queued upload call to the WCF Service raises an exception.
    public static event EventHandler<RequestExceptionEventArgs> RequestException;
    /// Occurs when the WCF Service QueueSmartcardUpload has completed.
    public static event EventHandler<QueueSmartcardUploadReturnEventArgs> QueueSmartcardUploadReturn;
    /// Occurs when the WCF Service QueueVUUpload has completed.
    public static event EventHandler<QueueVUUploadReturnEventArgs> QueueVUUploadReturn;

    
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueSmartcardUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnQueueSmartcardUploadReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)
	{
		// With no subscriber, the result is dropped silently.
		if (QueueSmartcardUploadReturn != null)
		{
		    // The sender is the Callback instance the dispatcher invoked, not the Agent that
		    // queued the request.
		    QueueSmartcardUploadReturn(this, new QueueSmartcardUploadReturnEventArgs(request, returnValue));
		}
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueSmartcardUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnQueueSmartcardUploadException(Request request, Exception ex)
	{
		// Dismiss is the outcome when no one is subscribed, so the failed upload is not kept for
		// retry by this handler's choice.
		OnExceptionAction exceptionAction = OnExceptionAction.Dismiss;
		
		if (RequestException != null)
		{
			// The current default action is passed in so handlers can read it before deciding
			// whether to replace it.
			RequestExceptionEventArgs args = new RequestExceptionEventArgs(request, ex, exceptionAction);

			// With several handlers, all share one args object. The value the last handler writes
			// is the one returned.
			RequestException(this, args);			
			// The action is read back after all handlers have run, so any handler's change to
			// ExceptionAction takes effect.
			exceptionAction = args.OnExceptionAction;
		}
		return exceptionAction;
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueExtendedSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueExtendedSmartcardUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnQueueExtendedSmartcardUploadReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueExtendedSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueExtendedSmartcardUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnQueueExtendedSmartcardUploadException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueVuUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueVuUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnQueueVuUploadReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)
	{
		// With no subscriber, the VU upload result is dropped silently.
		if (QueueVUUploadReturn != null)
		{
		    QueueVUUploadReturn(this, new QueueVUUploadReturnEventArgs(request, returnValue));
		}
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueVuUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueVuUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnQueueVuUploadException(Request request, Exception ex)
	{
		// Uses the same Dismiss default and the same shared RequestException event as the
		// smart-card upload path.
		OnExceptionAction exceptionAction = OnExceptionAction.Dismiss;
		
		if (RequestException != null)
		{
			// The current default action is passed in so handlers can read it before deciding
			// whether to replace it.
			RequestExceptionEventArgs args = new RequestExceptionEventArgs(request, ex, exceptionAction);

			RequestException(this, args);			
			// The action is read back after all handlers have run, so any handler's change to
			// ExceptionAction takes effect.
			exceptionAction = args.OnExceptionAction;
		}
		return exceptionAction;
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the AuthenticateUser service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnAuthenticateUserReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnAuthenticateUserReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the AuthenticateUser service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnAuthenticateUserException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnAuthenticateUserException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetJourneyTypeForDepot service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetJourneyTypeForDepotReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnGetJourneyTypeForDepotReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetJourneyTypeForDepot service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetJourneyTypeForDepotException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnGetJourneyTypeForDepotException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the CheckConnection service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnCheckConnectionReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnCheckConnectionReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the CheckConnection service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnCheckConnectionException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnCheckConnectionException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetUnknownVehicles service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetUnknownVehiclesReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnGetUnknownVehiclesReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetUnknownVehicles service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetUnknownVehiclesException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnGetUnknownVehiclesException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetLatestChartDateForDriver service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetLatestChartDateForDriverReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnGetLatestChartDateForDriverReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetLatestChartDateForDriver service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetLatestChartDateForDriverException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnGetLatestChartDateForDriverException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetDriverAlertList service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetDriverAlertListReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnGetDriverAlertListReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetDriverAlertList service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetDriverAlertListException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnGetDriverAlertListException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetDriverData service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetDriverDataReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
	public override void OnGetDriverDataReturn(Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult returnValue)
	{
		throw new System.NotImplementedException();
	}

	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetDriverData service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetDriverDataException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
	public override OnExceptionAction OnGetDriverDataException(Request request, Exception ex)
	{
		throw new System.NotImplementedException("Not implemented", ex);
	}
}
/// <summary>
/// Declares one return handler and one exception handler for every service operation. Any concrete
/// Callback must supply them all, and their names are the strings Agent registers in each
/// OfflineBehavior.
/// </summary>
public abstract class CallbackBase
{
    
    
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueSmartcardUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnQueueSmartcardUploadReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueSmartcardUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnQueueSmartcardUploadException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueExtendedSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueExtendedSmartcardUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnQueueExtendedSmartcardUploadReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueExtendedSmartcardUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueExtendedSmartcardUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnQueueExtendedSmartcardUploadException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the QueueVuUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnQueueVuUploadReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnQueueVuUploadReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the QueueVuUpload service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnQueueVuUploadException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnQueueVuUploadException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the AuthenticateUser service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnAuthenticateUserReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnAuthenticateUserReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the AuthenticateUser service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnAuthenticateUserException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnAuthenticateUserException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetJourneyTypeForDepot service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetJourneyTypeForDepotReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnGetJourneyTypeForDepotReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetJourneyTypeForDepot service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetJourneyTypeForDepotException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnGetJourneyTypeForDepotException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the CheckConnection service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnCheckConnectionReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnCheckConnectionReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the CheckConnection service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnCheckConnectionException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnCheckConnectionException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetUnknownVehicles service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetUnknownVehiclesReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnGetUnknownVehiclesReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetUnknownVehicles service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetUnknownVehiclesException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnGetUnknownVehiclesException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetLatestChartDateForDriver service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetLatestChartDateForDriverReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnGetLatestChartDateForDriverReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetLatestChartDateForDriver service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetLatestChartDateForDriverException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnGetLatestChartDateForDriverException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetDriverAlertList service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetDriverAlertListReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnGetDriverAlertListReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetDriverAlertList service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetDriverAlertListException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnGetDriverAlertListException(Request request, Exception ex);
	/// 
	///<summary>
	/// <para>This method handles the successful return of the request to the GetDriverData service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual void OnGetDriverDataReturn(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, object[] parameters, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult returnValue)</para>
	/// 
	///</summary>
	///<param name="returnValue" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult">
	/// <para>The return value of the called web service method.</para>
	///</param>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request object that contains the method that was called and the parameters that were specified.</para>
	///</param>
	///<param name="parameters" type="System.Object[]">
	/// <para>The parameters specified in the request.</para>
	///</param>
		public abstract void OnGetDriverDataReturn(Request request, object[] parameters, 
			Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult returnValue);
	/// 
	///<summary>
	/// <para>This method handles exceptions thrown while trying to access the GetDriverData service.</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public virtual Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction OnGetDriverDataException(Microsoft.Practices.SmartClient.DisconnectedAgent.Request request, Exception ex)</para>
	/// 
	///</summary>
	///<param name="request" type="Microsoft.Practices.SmartClient.DisconnectedAgent.Request">
	/// <para>The Request that has caused the web service exception.</para>
	///</param>
	///<param name="ex" type="System.Exception">
	/// <para>The Exception that has occured.</para>
	///</param>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OnExceptionAction" />. 
	/// <para>The action to perform upon encountering this exception.</para></returns>
		public abstract OnExceptionAction OnGetDriverDataException(Request request, Exception ex);
}
}
