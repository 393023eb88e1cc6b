namespace Valvatec.SmartanalysisD.UploadClient.Library.DSA.DigitalSmartManagerServiceClient
{
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using System;
using Microsoft.Practices.SmartClient.DisconnectedAgent;

/// <summary>
/// Client-side facade over the disconnected request queue. Every public call only enqueues a
/// Request and returns its RequestId. The service result arrives later through the static Callback
/// methods named in the request's OfflineBehavior.
/// </summary>
public class Agent
{
	private IRequestQueue requestQueue;
	/// <summary>
	/// The queue is shared with whatever dispatches it. This class only adds to it and never reads,
	/// removes or clears entries.
	/// </summary>
	public Agent(IRequestQueue requestQueue)
	{
		this.requestQueue = requestQueue;
	}

	/// 
	///<summary>
	/// <para>Full description for Class QueueSmartcardUpload</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueSmartcardUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid QueueSmartcardUpload(QueueUploadRequest request)
	{
		// A fresh default behavior is built on every call, so the one-day expiration counts from
		// this call and not from when the Agent was created.
		return this.QueueSmartcardUpload(request, GetQueueSmartcardUploadDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class QueueSmartcardUpload</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueSmartcardUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid QueueSmartcardUpload(QueueUploadRequest request, OfflineBehavior behavior)
	{
		// These assignments overwrite any callbacks already on the caller's behavior and change
		// the caller's instance. Reusing one behavior object for a different operation keeps
		// whichever callbacks were set last.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnQueueSmartcardUploadReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnQueueSmartcardUploadException");

		// The method name must match an operation on the online proxy contract exactly. It is
		// resolved by name when the request is dispatched, so a rename breaks at dispatch time
		// rather than at compile time. The request object is wrapped as the single call parameter.
		return EnqueueRequest("QueueSmartcardUpload", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetQueueSmartcardUploadDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetQueueSmartcardUploadDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetQueueSmartcardUploadDefaultBehavior()
	{
		// Start from the shared retry, expiration and proxy-factory settings, then attach only
		// this operation's callbacks.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		// The callback names are looked up on the Callback type by string. They must match a
		// public method there with a compatible signature, or the result cannot be delivered.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnQueueSmartcardUploadReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnQueueSmartcardUploadException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class QueueVuUpload</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueVuUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid QueueVuUpload(QueueUploadRequest request)
	{
		// Same pattern as the smart-card upload, but routed to the VU-upload callbacks.
		return this.QueueVuUpload(request, GetQueueVuUploadDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class QueueVuUpload</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueVuUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid QueueVuUpload(QueueUploadRequest request, OfflineBehavior behavior)
	{
		// The VU upload sends the same request and result types as the smart-card upload. Only the
		// method name and callbacks tell the two apart in the queue.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnQueueVuUploadReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnQueueVuUploadException");

		return EnqueueRequest("QueueVuUpload", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetQueueVuUploadDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetQueueVuUploadDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetQueueVuUploadDefaultBehavior()
	{
		// Builds the default settings for a VU upload, with a fresh expiration counted from now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnQueueVuUploadReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnQueueVuUploadException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class AuthenticateUser</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult AuthenticateUser(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid AuthenticateUser(AuthenticateUserRequest request)
	{
		// Results are delivered only through Callback.OnAuthenticateUserReturn, never through the
		// returned Guid.
		return this.AuthenticateUser(request, GetAuthenticateUserDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class AuthenticateUser</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult AuthenticateUser(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid AuthenticateUser(AuthenticateUserRequest request, OfflineBehavior behavior)
	{
		// The callback names must stay in step with the Callback class, because the binding is by
		// string only.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnAuthenticateUserReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnAuthenticateUserException");

		return EnqueueRequest("AuthenticateUser", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetAuthenticateUserDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetAuthenticateUserDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetAuthenticateUserDefaultBehavior()
	{
		// Builds the default settings for AuthenticateUser, with a fresh expiration counted from
		// now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnAuthenticateUserReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnAuthenticateUserException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetJourneyTypeForDepot</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult GetJourneyTypeForDepot(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request)
	{
		// The double "GetGet" in the helper name comes from the operation name being prefixed with
		// "Get". It must stay in step with the method declared below.
		return this.GetJourneyTypeForDepot(request, GetGetJourneyTypeForDepotDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetJourneyTypeForDepot</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult GetJourneyTypeForDepot(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request, OfflineBehavior behavior)
	{
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetJourneyTypeForDepotReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetJourneyTypeForDepotException");

		// The operation name must match the proxy contract exactly, because it is resolved at
		// dispatch time.
		return EnqueueRequest("GetJourneyTypeForDepot", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetGetJourneyTypeForDepotDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetGetJourneyTypeForDepotDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetGetJourneyTypeForDepotDefaultBehavior()
	{
		// Builds the default settings for GetJourneyTypeForDepot, with a fresh expiration counted
		// from now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetJourneyTypeForDepotReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetJourneyTypeForDepotException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class CheckConnection</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult CheckConnection(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid CheckConnection(CheckConnectionRequest request)
	{
		// Even a connectivity check goes through the queue, so it is sent only when the queue
		// dispatches it and may be retried and expire like any other request.
		return this.CheckConnection(request, GetCheckConnectionDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class CheckConnection</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult CheckConnection(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid CheckConnection(CheckConnectionRequest request, OfflineBehavior behavior)
	{
		// The callbacks are bound by name, so they must match the methods on Callback.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnCheckConnectionReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnCheckConnectionException");

		return EnqueueRequest("CheckConnection", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetCheckConnectionDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetCheckConnectionDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetCheckConnectionDefaultBehavior()
	{
		// Builds the default settings for CheckConnection, with a fresh expiration counted from
		// now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnCheckConnectionReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnCheckConnectionException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetUnknownVehicles</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult GetUnknownVehicles(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetUnknownVehicles(GetUnknownVehiclesRequest request)
	{
		// The result is reported only through the callback registered below, keyed by the returned
		// RequestId.
		return this.GetUnknownVehicles(request, GetGetUnknownVehiclesDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetUnknownVehicles</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult GetUnknownVehicles(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetUnknownVehicles(GetUnknownVehiclesRequest request, OfflineBehavior behavior)
	{
		// The callbacks are bound by name, so they must match the methods on Callback.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetUnknownVehiclesReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetUnknownVehiclesException");

		return EnqueueRequest("GetUnknownVehicles", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetGetUnknownVehiclesDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetGetUnknownVehiclesDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetGetUnknownVehiclesDefaultBehavior()
	{
		// Builds the default settings for GetUnknownVehicles, with a fresh expiration counted from
		// now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetUnknownVehiclesReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetUnknownVehiclesException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetLatestChartDateForDriver</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult GetLatestChartDateForDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request)
	{
		// The result is reported only through the callback registered below, keyed by the returned
		// RequestId.
		return this.GetLatestChartDateForDriver(request, GetGetLatestChartDateForDriverDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetLatestChartDateForDriver</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult GetLatestChartDateForDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request, OfflineBehavior behavior)
	{
		// The callbacks are bound by name, so they must match the methods on Callback.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetLatestChartDateForDriverReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetLatestChartDateForDriverException");

		return EnqueueRequest("GetLatestChartDateForDriver", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetGetLatestChartDateForDriverDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetGetLatestChartDateForDriverDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetGetLatestChartDateForDriverDefaultBehavior()
	{
		// Builds the default settings for GetLatestChartDateForDriver, with a fresh expiration
		// counted from now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetLatestChartDateForDriverReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetLatestChartDateForDriverException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetDriverAlertList</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult GetDriverAlertList(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetDriverAlertList(GetDriverAlertListRequest request)
	{
		// The result is reported only through the callback registered below, keyed by the returned
		// RequestId.
		return this.GetDriverAlertList(request, GetGetDriverAlertListDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetDriverAlertList</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult GetDriverAlertList(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetDriverAlertList(GetDriverAlertListRequest request, OfflineBehavior behavior)
	{
		// The callbacks are bound by name, so they must match the methods on Callback.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetDriverAlertListReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetDriverAlertListException");

		return EnqueueRequest("GetDriverAlertList", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetGetDriverAlertListDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetGetDriverAlertListDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetGetDriverAlertListDefaultBehavior()
	{
		// Builds the default settings for GetDriverAlertList, with a fresh expiration counted from
		// now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetDriverAlertListReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetDriverAlertListException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetDriverData</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult GetDriverData(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request)</para>
	/// 
	///</summary>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetDriverData(GetDriverDataRequest request)
	{
		// The result is reported only through the callback registered below, keyed by the returned
		// RequestId.
		return this.GetDriverData(request, GetGetDriverDataDefaultBehavior());
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetDriverData</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult GetDriverData(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request)</para>
	/// 
	///</summary>
	///<param name="behavior" type="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior">
	/// <para>This property overrides the default offline behavior.</para>
	///</param>
	///<param name="request" type="Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest">
	/// <para>Contains all input data.</para>
	///</param>
	///<returns>A <see cref="System.Guid" />. 
	/// <para>Full description of return value</para></returns>
	public Guid GetDriverData(GetDriverDataRequest request, OfflineBehavior behavior)
	{
		// The callbacks are bound by name, so they must match the methods on Callback.
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetDriverDataReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetDriverDataException");

		return EnqueueRequest("GetDriverData", behavior, new object[]{request});
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetGetDriverDataDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetGetDriverDataDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetGetDriverDataDefaultBehavior()
	{
		// Builds the default settings for GetDriverData, with a fresh expiration counted from now.
		OfflineBehavior behavior = GetAgentDefaultBehavior();
		
		behavior.ReturnCallback = new CommandCallback(typeof(Callback), "OnGetDriverDataReturn");
		behavior.ExceptionCallback = new CommandCallback(typeof(Callback), "OnGetDriverDataException");

		return behavior;
	}

	/// 
	///<summary>
	/// <para>Full description for Class OnlineProxyType</para>
	/// 
	///</summary>
	///<returns>A <see cref="System.Type" />. 
	/// <para>The type of the generated online proxy.</para></returns>
	public static Type OnlineProxyType
	{
		get
		{
			// Stored on every Request, so the dispatcher knows which generated client type the
			// call targets.
			return typeof(DigitalSmartManagerServiceClient);
		}
	}
	
	/// 
	///<summary>
	/// <para>Full description for Class Endpoint</para>
	/// 
	///</summary>
	///<returns>A <see cref="System.String" />. 
	/// <para>The endpoint string of the generated online proxy.</para></returns>
	public static string Endpoint
	{
		get
		{
			//We don't embed the endpoint information in the disconnected agent proxy, we assume it is defined in the configuration file.
			return String.Empty;
		}
	}

	/// 
	///<summary>
	/// <para>Full description for Class GetAgentDefaultBehavior</para>
	/// 
	/// <para>Signature:</para>
	/// 
	/// <para>public static Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior GetAgentDefaultBehavior()</para>
	/// 
	///</summary>
	///<returns>A <see cref="Microsoft.Practices.SmartClient.DisconnectedAgent.OfflineBehavior" />. 
	/// <para>Full description of return value</para></returns>
	public static OfflineBehavior GetAgentDefaultBehavior() 
	{
		// A new object is returned each time, so callers can change it without affecting other
		// requests. MaxRetries caps the retries of a failing dispatch at 3. The expiration is one
		// day after creation in local time: a request queued at 09:30 on Monday lapses at 09:30 on
		// Tuesday, even if it was never sent. The proxy factory creates the channel for the
		// IDigitalSmartManagerService contract.
		return new OfflineBehavior()
		{
			MaxRetries = 3,
			Stamps = 1,
			Expiration = DateTime.Now + new TimeSpan(1, 0, 0, 0),
			ProxyFactoryType = typeof(Valvatec.SmartClient.DisconnectedAgent.ExtendedWCFProxyFactory<Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.IDigitalSmartManagerService>)
		};
	}
	
	/// <summary>
	/// The request is fully built before it is enqueued, so the dispatcher never sees a partly
	/// filled request.
	/// </summary>
	private Guid EnqueueRequest(string methodName, OfflineBehavior behavior, params object[] arguments)
	{
		Request request = CreateRequest(methodName, behavior, arguments);
		requestQueue.Enqueue(request);
		// The id is read from the request object after enqueueing. Callers match it against the
		// Request passed into the callbacks and event args to pair results with calls.
		return request.RequestId;
	}

	/// <summary>
	/// With the params array, callers passing "new object[]{request}" supply the argument array
	/// itself, so CallParameters holds exactly one element, the request.
	/// </summary>
	private static Request CreateRequest(string methodName, OfflineBehavior behavior, params object[] arguments)
	{
		return new Request()
		{
			MethodName = methodName,
			Behavior = behavior,
			CallParameters = arguments,
			OnlineProxyType = OnlineProxyType,
			Endpoint = Endpoint
		};
	}
}
}
