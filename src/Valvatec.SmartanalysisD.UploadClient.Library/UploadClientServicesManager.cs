/*
 * Wraps one WCF service client with a cached user's credentials, retry loops and a disconnected
 * request queue for uploads, and turns their outcomes into events. Callers get an instance from
 * NewUploadClientServicesManager and call AuthenticateUser first: it stores the credentials,
 * builds the principal, caches depots and role ids and, on success, rebuilds the queue manager and
 * agent that QueueSmartcardUpload, QueueVuUpload and RequeueDeadLetterRequests use. Each service
 * call goes through the DigitalSmartManagerWcf property, which builds a proxy lazily. Any failure
 * calls ClearServiceProxy, so the next pass of a retry loop gets a fresh proxy. Security faults
 * whose message says "locked" or "could not be validated" end a loop at once and are reported
 * through events or result objects. Queue, dispatch and callback events from the request manager
 * are re-raised as upload events that carry the current queue length.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Security;
using System.Net;
using System.Security.Principal;
using Valvatec.SmartClient.DisconnectedAgent;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using Microsoft.Practices.SmartClient.DisconnectedAgent;
using Microsoft.Practices.SmartClient.ConnectionMonitor;
using Valvatec.Security.Entities;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using MSBENExceptionHandling = Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy;

namespace Valvatec.SmartanalysisD.UploadClient.Library
{
  /// <summary>
  /// Instances come only from NewUploadClientServicesManager, because the constructor is private.
  /// State shared across calls is the cached credentials and principal, the lazily built proxy, and
  /// the request manager and agent that are created on a successful sign-in.
  /// </summary>
  public class UploadClientServicesManager
  {
    #region Events

    /// <summary>
    /// Raised from the queue's enqueue event with the queue count read at the moment the handler
    /// runs.
    /// </summary>
    public event UploadQueuedEventHandler UploadEnqueued;
    public event UploadDispatchedEventHandler UploadDispatched;
    public event UploadCompletedEventHandler UploadCompleted;
    public event UploadFailedEventHandler UploadFailed;
    /// <summary>
    /// Raised on every connection monitor change and on each CheckOnlineStatus call, even when the
    /// status has not changed.
    /// </summary>
    public event OnlineStatusChangedEventHandler OnlineStatusChanged;
    /// <summary>
    /// Raised only through OnUserAccountLocked; AuthenticateUser and GetIsNewDriverAsync set the
    /// locked flag on their own and do not raise this event.
    /// </summary>
    public event UserAccountLockedEventHandler UserAccountLocked;
    public event UserNotAuthenticatedEventHandler UserNotAuthenticated;

    /// <summary>
    /// Raised inside the completion callback of BeginGetIsNewDriver, so handlers may run on a
    /// thread other than the one that called GetIsNewDriverAsync.
    /// </summary>
    public event GetIsNewDriverAsyncCompleteEventHandler GetIsNewDriverAsyncCompleted;

    /// <summary>
    /// Raised only by OnLocationChanged; the CurrentLocationId and CurrentLocationName setters
    /// raise nothing.
    /// </summary>
    public event LocationChangedEventHandler LocationChanged;

    #endregion

    #region Fields, Properties & Constructors

    //It is important that this is not set lower than two in the default case to avoid 
    //issues with update when it is first deployed and the SCAUD_UploadClient.config file
    //is non-existant and it errors on first fetch after update.  The standard behaviour
    //takes care of this and fetches the config from the server using the current bureau
    //config or the default bureau 3.
    private int _retryCountLimit = 2;
    
    /// <summary>
    /// -1 marks no selected location; OnLocationChanged resets an unknown id to this value and then
    /// shows the prompt name.
    /// </summary>
    private int _currentLocationId = -1;
    /// <summary>
    /// The setter stores any value without checks or events; call OnLocationChanged afterwards to
    /// validate the id against the operator depots and to notify subscribers.
    /// </summary>
    public int CurrentLocationId
    {
      get
      {
        return _currentLocationId;
      }
      set
      {
        _currentLocationId = value;
      }
    }

    private string _currentLocationName = String.Empty;
    public string CurrentLocationName
    {
      get
      {
        return _currentLocationName;
      }
      set
      {
        _currentLocationName = value;
      }
    }

    /// <summary>
    /// Created from configuration in the constructor; its IsConnected value is read each time
    /// online status is reported.
    /// </summary>
    ConnectionMonitor _connectionMonitor;
    /// <summary>
    /// Null until DigitalSmartManagerWcf is first read, and null again after each
    /// ClearServiceProxy.
    /// </summary>
    DigitalSmartManagerServiceClient _digitalSmartManagerServiceClient;
    /// <summary>
    /// Null until the first AuthenticateUser call that returns an authenticated result; each later
    /// successful sign-in replaces it with a new manager.
    /// </summary>
    ExtendedRequestManager _disconnectedAgentRequestManager;
    /// <summary>
    /// Bound to the current manager's queue and null until the same point, so QueueSmartcardUpload
    /// and QueueVuUpload need a prior successful AuthenticateUser.
    /// </summary>
    DSA.DigitalSmartManagerServiceClient.Agent _digitalSmartManagerServiceDisconnectedAgent;
    /// <summary>
    /// Set by AuthenticateUser before its first service call, because the proxy getter refuses to
    /// build a client unless both fields are set; AuthenticateUserCheck also compares against them.
    /// </summary>
    string _userName;
    string _password;
    /// <summary>
    /// Set when the service reports a locked account; cleared by any AuthenticateUser pass that
    /// returns normally or ends on the not-validated branch.
    /// </summary>
    bool _userAccountLocked;
    /// <summary>
    /// Role ids from the last authentication result, handed back by AuthenticateUserCheck without a
    /// service call.
    /// </summary>
    string[] _roleIds;
    /// <summary>
    /// Copied to WebRequest.DefaultWebProxy on every read of DigitalSmartManagerWcf, so it changes
    /// a process-wide default, not only this proxy.
    /// </summary>
    NetworkCredential _proxyCredentials;
    /// <summary>
    /// In demo mode IsAuthenticated is always true and OnLocationChanged skips the depot check.
    /// </summary>
    bool _isDemo;
    IPrincipal _currentPrincipal;

    public string Username
    {
      get { return _userName; }
    }

    /// <summary>
    /// Filled from each authentication result; OnLocationChanged matches on each value's DepotId,
    /// not on the dictionary key.
    /// </summary>
    Dictionary<int, DepotInfo> _operatorDepotInfos;
    public Dictionary<int, DepotInfo> OperatorDepotInfos
    {
      get { return _operatorDepotInfos; }
    }

    /// <summary>
    /// Write-only; it takes effect on the next read of DigitalSmartManagerWcf.
    /// </summary>
    public NetworkCredential ProxyCredentials
    {
      set
      {
        _proxyCredentials = value;
      }
    }

    private UploadClientServicesManager()
    {
      // Subscribing here lets online status events flow before any user has signed in.
      _connectionMonitor = ConnectionMonitorFactory.CreateFromConfiguration();
      _connectionMonitor.Connections.ConnectionStatusChanged += new EventHandler<ConnectionEventArgs>(Connections_ConnectionStatusChanged);
    }

    /// <summary>
    /// This is called after every successful AuthenticateUser. Each call first stops the previous
    /// request manager and removes the earlier handlers from the static Callback events before
    /// subscribing again.
    /// </summary>
    private void InitialiseDisconnectedServiceAgent(IProxyAttributes extendedAttributes)
    {
      // Stopping dispatch and detaching from the old manager first keeps it from dispatching
      // alongside the new one and keeps its events out of this instance's handlers.
      if (_disconnectedAgentRequestManager != null)
      {
        _disconnectedAgentRequestManager.StopAutomaticDispatch();
        _disconnectedAgentRequestManager.RequestQueue.RequestEnqueued -= new EventHandler<RequestEnqueuedEventArgs>(OnRequestEnqueued);
        _disconnectedAgentRequestManager.RequestDispatched -= new EventHandler<RequestDispatchedEventArgs>(OnRequestDispatched);
      }
      // Removing a handler that was never added does nothing for a C# event, so these lines are
      // harmless on the first call; on later calls they stop each static callback from firing this
      // instance's handler twice. The new delegates match the old ones because delegates compare
      // by target and method.
      DSA.DigitalSmartManagerServiceClient.Callback.QueueSmartcardUploadReturn -= new EventHandler<DSA.DigitalSmartManagerServiceClient.QueueSmartcardUploadReturnEventArgs>(OnQueueSmartcardUploadReturn);
      DSA.DigitalSmartManagerServiceClient.Callback.RequestException -= new EventHandler<DSA.DigitalSmartManagerServiceClient.RequestExceptionEventArgs>(OnRequestException);

      // The new manager works over the configured "QueueDatabase" store and takes the attributes
      // built by AuthenticateUser, which carry the user's name and password.
      _disconnectedAgentRequestManager = ExtendedDatabaseRequestManagerInitializer.Initialize("QueueDatabase", extendedAttributes);

      //subscribe to events from the disconnected agent components.
      _disconnectedAgentRequestManager.RequestQueue.RequestEnqueued += new EventHandler<RequestEnqueuedEventArgs>(OnRequestEnqueued);
      _disconnectedAgentRequestManager.RequestDispatched += new EventHandler<RequestDispatchedEventArgs>(OnRequestDispatched);
      DSA.DigitalSmartManagerServiceClient.Callback.QueueSmartcardUploadReturn += new EventHandler<DSA.DigitalSmartManagerServiceClient.QueueSmartcardUploadReturnEventArgs>(OnQueueSmartcardUploadReturn);
      DSA.DigitalSmartManagerServiceClient.Callback.RequestException += new EventHandler<DSA.DigitalSmartManagerServiceClient.RequestExceptionEventArgs>(OnRequestException);
      // The agent writes to this manager's queue, so uploads queued through it are the ones this
      // manager dispatches.
      _digitalSmartManagerServiceDisconnectedAgent = new DSA.DigitalSmartManagerServiceClient.Agent(_disconnectedAgentRequestManager.RequestQueue);

      // Dispatch starts only after all handlers are attached, so no event from the new manager is
      // missed.
      _disconnectedAgentRequestManager.StartAutomaticDispatch();
    }

    /// <summary>
    /// Each call makes a separate instance with its own connection monitor and subscription.
    /// </summary>
    public static UploadClientServicesManager NewUploadClientServicesManager()
    {
      return new UploadClientServicesManager();
    }

    void Connections_ConnectionStatusChanged(object sender, ConnectionEventArgs e)
    {
      // Reports IsConnected as read now, not a value taken from the event arguments.
      OnOnlineStatusChanged(this, new OnlineStatusChangedEventArgs() { IsOnline = _connectionMonitor.IsConnected });
    }

    #region Disconnected Agent Events
    void OnRequestEnqueued(object sender, RequestEnqueuedEventArgs e)
    {
      // Every enqueue is reported as EnqueuedSucceeded with an empty message.
      OnUploadEnqueued(this, new UploadRequestEventArgs(e.Request.RequestId, UploadRequestResult.EnqueuedSucceeded, String.Empty, _disconnectedAgentRequestManager.RequestQueue.GetCount()));
    }

    void OnRequestDispatched(object sender, RequestDispatchedEventArgs e)
    {
      string message = String.Empty;
      // These defaults cover any DispatchResult not listed below, which gives DispatchFailed with
      // an empty message.
      UploadRequestResult result = UploadRequestResult.DispatchFailed;

      switch (e.Result)
      {
        case DispatchResult.Expired:
          result = UploadRequestResult.Expired;
          message = String.Format(Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_UPLOAD_EXPIRED, e.Request.RequestId.ToString());
          break;
        case DispatchResult.Failed:
          result = UploadRequestResult.DispatchFailed;
          message = String.Format(Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_UPLOAD_DISPATCH_ERROR, e.Request.RequestId.ToString());
          break;
        case DispatchResult.Succeeded:
          result = UploadRequestResult.DispatchSucceeded;
          message = String.Format(Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_UPLOAD_DISPATCH_SUCCESS, e.Request.RequestId.ToString());
          break;
      }
      //Without further action this request remains in the queue in its current state
      //and will retried according to the retry intervals.
      OnUploadDispatched(this, new UploadRequestEventArgs(e.Request.RequestId, result, message, _disconnectedAgentRequestManager.RequestQueue.GetCount()));
    }

    /// <summary>
    /// Reached through the static callback when a queued smartcard upload returns, and reported as
    /// UploadSucceeded.
    /// </summary>
    void OnQueueSmartcardUploadReturn(object sender, DSA.DigitalSmartManagerServiceClient.QueueSmartcardUploadReturnEventArgs e)
    {
      OnUploadCompleted(this, new UploadRequestEventArgs(e.Request.RequestId, UploadRequestResult.UploadSucceeded, String.Empty, _disconnectedAgentRequestManager.RequestQueue.GetCount()));
    }

    void OnRequestException(object sender, DSA.DigitalSmartManagerServiceClient.RequestExceptionEventArgs e)
    {
      // The exception's full text, stack trace included, becomes the event message.
      OnUploadFailed(this, new UploadRequestEventArgs(e.Request.RequestId, UploadRequestResult.UploadFailed, e.Exception.ToString(), _disconnectedAgentRequestManager.RequestQueue.GetCount()));
    }
    #endregion

    #endregion

    #region Authentication

    public bool IsDemo
    {
      get { return _isDemo; }
      set { _isDemo = value; }
    }

    /// <summary>
    /// Every service call in this class reads this property again on each pass, so after
    /// ClearServiceProxy the next pass gets a new proxy with the cached credentials. A proxy in the
    /// Faulted state is also replaced here.
    /// </summary>
    public DigitalSmartManagerServiceClient DigitalSmartManagerWcf
    {
      get
      {
        if (_digitalSmartManagerServiceClient == null || _digitalSmartManagerServiceClient.State == CommunicationState.Faulted)
        {
          // If AuthenticateUser has not yet stored both values, the retry loops catch this
          // ApplicationException like any other failure.
          if (_password == null || _userName == null)
          {
            throw new ApplicationException("Username and/or password has not been provided - WCF proxy ClientCredentials cannot be set. Please supply ClientCredentials prior to initialising the DigitalSmartManagerServiceClient.");
          }

          _digitalSmartManagerServiceClient = new DigitalSmartManagerServiceClient();
          _digitalSmartManagerServiceClient.ClientCredentials.UserName.UserName = _userName;
          _digitalSmartManagerServiceClient.ClientCredentials.UserName.Password = _password;
        }

        if (_proxyCredentials != null)
        {
          // This runs on every read, not only when a proxy is built, so credentials set after the
          // proxy exists are applied on the next read.
          WebRequest.DefaultWebProxy.Credentials = _proxyCredentials;
        }

        return _digitalSmartManagerServiceClient;
      }
    }

    public IPrincipal CurrentPrincipal
    {
      get { return _currentPrincipal; }
    }

    public SmartanalysisPrincipal CurrentSmartanalysisPrincipal
    {
      get { return _currentPrincipal as SmartanalysisPrincipal; }
    }

    public SmartanalysisIdentity CurrentSmartanalysisIdentity
    {
      // Null when the principal is missing, is not a SmartanalysisPrincipal, or its identity is
      // not a SmartanalysisIdentity.
      get {return CurrentSmartanalysisPrincipal != null ? CurrentSmartanalysisPrincipal.Identity as SmartanalysisIdentity : null;}
    }

    public bool IsAuthenticated
    {
      // Demo mode gives true whatever the principal is; otherwise the value is false until
      // AuthenticateUser has stored a principal.
      get { return _isDemo ? true : (_currentPrincipal == null ? false : _currentPrincipal.Identity.IsAuthenticated); }
    }

    public int LoggedOnUserId
    {
      get
      {
        // Returns -1 while no SmartanalysisPrincipal is stored; LoggedOnUserBureauId below follows
        // the same rule.
        SmartanalysisPrincipal smartPrincipal = CurrentPrincipal as SmartanalysisPrincipal;
        if (smartPrincipal != null)
        {
          SmartanalysisIdentity ident = smartPrincipal.Identity as SmartanalysisIdentity;
          return ident.UserId;
        }
        else
        {
          return -1;
        }
      }
    }

    public int LoggedOnUserBureauId
    {
      get
      {
        SmartanalysisPrincipal smartPrincipal = CurrentPrincipal as SmartanalysisPrincipal;
        if (smartPrincipal != null)
        {
          SmartanalysisIdentity ident = smartPrincipal.Identity as SmartanalysisIdentity;
          return ident.UserBureauId;
        }
        else
        {
          return -1;
        }
      }
    }

    public static SmartanalysisPrincipal ConstructSmartanalysisPrincipal(string userName, int userId, int userBureauId, string authenticationType, IEnumerable<string> roleIds, IEnumerable<int> permissionIds)
    {
      // Passes -1 in the factory's fourth position and forwards the other arguments unchanged.
      return SmartanalysisPrincipalFactory.ConstructSmartanalysisPrincipal(userName, userId, userBureauId, -1, authenticationType, roleIds, permissionIds);
    }

    public void ClearServiceProxy()
    {
      if (_digitalSmartManagerServiceClient != null)
      {
        try
        {
          // A faulted channel is aborted because Close on a faulted WCF channel throws; Close lets
          // an open channel shut down in an orderly way.
          if (_digitalSmartManagerServiceClient.State == CommunicationState.Faulted)
          {
            _digitalSmartManagerServiceClient.Abort();
          }
          else
          {
            _digitalSmartManagerServiceClient.Close();
          }
        }
        catch
        {
          //do nothing
        }
        finally
        {
          //Always clear the client - this will cause a new proxy instance to be created next time DigitalSmartManagerWcf accessed
          _digitalSmartManagerServiceClient = null;
        }
      }
    }

    public void CheckOnlineStatus()
    {
      // Raises the current state on demand, so subscribers can read it without waiting for a
      // change.
      OnOnlineStatusChanged(this, new OnlineStatusChangedEventArgs() { IsOnline = _connectionMonitor.IsConnected });
    }

    public bool OnlineStatusIsConnected
    {
      get { return _connectionMonitor.IsConnected; }
    }

    public int RequestQueueLength
    {
      // Returns 0 before the first successful authentication, when no queue exists yet.
      get { return _disconnectedAgentRequestManager != null ? _disconnectedAgentRequestManager.RequestQueue.GetCount() : 0; }
    }

    public void OnLocationChanged()
    {
      // Example: with CurrentLocationId 7 and depots whose DepotIds are 3 and 5, the id becomes -1
      // and the next line sets the prompt name. In demo mode any id is kept. The depot dictionary
      // comes from AuthenticateUser, so a non-demo call with an id other than -1 needs a prior
      // sign-in.
      if (!IsDemo && CurrentLocationId != -1 && !_operatorDepotInfos.Values.Where(d => d.DepotId == CurrentLocationId).Any()) CurrentLocationId = -1;
      // Only -1 resets the name; a valid id keeps whatever name the caller set.
      if (CurrentLocationId == -1) CurrentLocationName = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.PROMPT_NO_LOCATION_SELECTED;

      LocationChangedEventArgs args = new LocationChangedEventArgs() { LocationId = CurrentLocationId, LocationName = CurrentLocationName };
      if (LocationChanged != null)
      {
        LocationChanged(this, args);
      }
    }

    public void LogException(Exception exception, string message, string policy)
    {
      // An authenticated identity adds the user id, user name and current location to the logged
      // message; otherwise the anonymous wording is used.
      if (CurrentSmartanalysisIdentity != null && CurrentSmartanalysisIdentity.IsAuthenticated)
      {
        // HandleException returns true when the policy calls for a rethrow; what is then thrown is
        // the original exception, not the ApplicationException wrapper.
        if (MSBENExceptionHandling.HandleException(
              new ApplicationException(
                Utilities.GetRemoteExceptionMessage(CurrentSmartanalysisIdentity.UserId, Username, CurrentLocationId, CurrentLocationName, exception, message),
                exception),
              policy)
            )
        {
          throw exception;
        }
      }
      else
      {
        LogAnonymousException(exception, message, policy);
      }
    }

    /// <summary>
    /// Static so that it can be used before any instance or sign-in exists.
    /// </summary>
    public static void LogAnonymousException(Exception exception, string message, string policy)
    {
      if (MSBENExceptionHandling.HandleException(new ApplicationException(String.Format(@"Exception logged before user has been authenticated, so no login details are available. Message: [{0}]", message), exception), policy))
      {
        throw exception;
      }
    }

    public CheckConnectionResult CheckConnection()
    {
      CheckConnectionResult result = null;
      int tries = 0;
      bool done = false;

      // Trace with a limit of 2: a first failing call leaves tries at 1, which is below the limit,
      // so the proxy is cleared and the call is repeated; a second failure leaves tries at 2 and
      // returns an error result. Lock and validation faults end the loop on the first pass.
      while (!done && tries++ <= _retryCountLimit)
      {
        try
        {
          CheckConnectionRequest request = new CheckConnectionRequest();
          result = DigitalSmartManagerWcf.CheckConnection(request);
          done = true;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            // Lock and validation failures are recognised only by substrings of the inner fault's
            // message; here the fault text goes into Result, with no ErrorInformation.
            if (ex.InnerException.Message.Contains("locked"))
            {
              OnUserAccountLocked();
              return new CheckConnectionResult() { Result = ex.InnerException.Message };
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              OnUserNotAuthenticated();
              return new CheckConnectionResult() { Result = ex.InnerException.Message };
            }
          }
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            return new CheckConnectionResult()
            {
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex },
                Messages = new string[] { ex.Message }
              }
            };
          }
        }
        catch (CommunicationException commEx)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            return new CheckConnectionResult()
            {
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { commEx },
                Messages = new string[] { commEx.Message }
              }
            };
          }
        }
        catch (Exception ex)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            return new CheckConnectionResult()
            {
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex },
                Messages = new string[] { ex.Message }
              }
            };
          }
        }
      }

      // Every failing path returns from inside the loop by its last pass, so this line is reached
      // only after a call returned normally and gives back the service's own result.
      return result;
    }

    public AuthenticateUserResult AuthenticateUserCheck(string userName, string password)
    {
      // Checks only the values cached by the last AuthenticateUser, using ordinal, case-sensitive
      // string comparison and no service call; a recorded lock always gives false.
      if (CurrentSmartanalysisPrincipal != null && CurrentSmartanalysisPrincipal.Identity.IsAuthenticated && !_userAccountLocked && _userName.Equals(userName) && _password.Equals(password))
      {
        return
          new AuthenticateUserResult()
          {
            IsAuthenticated = true,
            IsAccountLocked = false,
            RoleIds = _roleIds
          };
      }
      else
      {
        // Only IsAuthenticated is set on this result.
        return
          new AuthenticateUserResult()
          {
            IsAuthenticated = false
          };
      }
    }

    public AuthenticateUserResult AuthenticateUser(string userName, string password, string version)
    {
      AuthenticateUserResult result = null;

      // Stored before the loop because the proxy getter builds its client from these fields; they
      // stay stored even when authentication fails.
      _userName = userName;
      _password = password;

      int tries = 0;
      bool done = false;

      // Each pass counts up before it runs. With the limit at 2, a pass that throws returns its
      // error result at the second try (2 >= 2), so at most two calls are made. A call that
      // returns normally, with IsAuthenticated true or false, sets done and ends the loop.
      while (!done && tries++ <= _retryCountLimit)
      {
        try
        {
          result = DigitalSmartManagerWcf.AuthenticateUser(new AuthenticateUserRequest() { Username = userName, Password = password, Version = version });
          // The principal, depots and role ids are replaced from any result the service returns,
          // including one with IsAuthenticated false.
          _currentPrincipal = ConstructSmartanalysisPrincipal(userName, result.UserId, result.UserBureauId, "Custom", result.RoleIds, result.PermissionIds);
          _operatorDepotInfos = result.OperatorDepotsInfo;
          _userAccountLocked = false; //Unlock is user successfully authenticates

          //Cache role Ids.
          _roleIds = result.RoleIds;

          if (result.IsAuthenticated)
          {
            // Only an authenticated result rebuilds the disconnected agent, using the same
            // credentials as its endpoint credentials.
            InitialiseDisconnectedServiceAgent(new ExtendedProxyAttributes()
            {
              EnpointCredentialsUsername = userName,
              EnpointCredentialsPassword = password
            });
            done = true;
          }
          else
          {
            //Clear the service client otherwise further attempts to use it on this occasion only, after it is disposed.
            ClearServiceProxy();
            done = true;
          }
        }
        catch (EndpointNotFoundException ex)
        {
          // An endpoint that cannot be found is not retried; when the inner exception is a
          // WebException, that inner exception is thrown in place of the wrapper.
          if (ex.InnerException is WebException) throw ex.InnerException;
          throw;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            // Here the lock is recorded and reported through the result, with no UserAccountLocked
            // event.
            if (ex.InnerException.Message.Contains("locked"))
            {
              //Clear service proxy
              ClearServiceProxy();
              //Update account status
              _userAccountLocked = true;
              return new AuthenticateUserResult()
              {
                IsAuthenticated = false,
                IsAccountLocked = true
              };
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              //Clear service proxy
              ClearServiceProxy();
              //Update account status
              _userAccountLocked = false;
              result = new AuthenticateUserResult()
              {
                IsAuthenticated = false,
                IsAccountLocked = false
              };
              return result;
            }
          }
          //Clear service proxy
          ClearServiceProxy();

          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            // On the last pass the error result holds the exception but, unlike CheckConnection,
            // no Messages.
            result = new AuthenticateUserResult()
            {
              IsAuthenticated = false,
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
        catch (Exception ex)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            result = new AuthenticateUserResult()
            {
              IsAuthenticated = false,
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
      }
      return result;
    }
    #endregion

    #region Requests
    public void DoDriverCardAnalysis(ReadOnly.DriverCardDownloadInfo driverCardDownloadInfo, string targetCultureCode, bool isAnalysisRequired, bool isSelectShiftsRequired, out ReadOnly.DriverCardDownloadInfo analysedCardDownloadInfo, out ReadOnly.DriverCardDownloadInfo selectedShiftsCardDownloadInfo, bool createCompleteFixWeeks = false)
    {
      // A download depot id of -1, the same value that marks no location elsewhere in this class,
      // skips the service call and returns both outputs as null without an exception.
      if (driverCardDownloadInfo.DownloadDepotId == -1)
      {
        analysedCardDownloadInfo = null;
        selectedShiftsCardDownloadInfo = null;
        return;
      }

      if (driverCardDownloadInfo.DriverCardMasterFile == null)
      {
        throw new ApplicationException("Cannot complete analysis. DriverCardMasterFile instance is null.");
      }

      // The request sends the raw master file contents together with the caller's flags and
      // culture.
      GetDriverDataRequest request = new GetDriverDataRequest();
      request.BureauId = driverCardDownloadInfo.BureauId;
      request.CultureCode = targetCultureCode;
      request.DownloadDepotId = driverCardDownloadInfo.DownloadDepotId;
      request.DriverCardMasterFileContents = driverCardDownloadInfo.DriverCardMasterFile.Contents;
      request.IsAnalysisRequired = isAnalysisRequired;
      request.IsSelectShiftsRequired = isSelectShiftsRequired;

      GetDriverDataResult getDriverDataResult = null;
      // Set before the loop so every exit leaves defined outputs; a value set by a pass that later
      // fails is overwritten when a retry succeeds.
      analysedCardDownloadInfo = null;
      selectedShiftsCardDownloadInfo = null;

      int tries = 0;
      bool done = false;

      // When every attempt fails, the last attempt's exception reaches the caller, with both
      // outputs null.
      while (!done && tries++ <= _retryCountLimit)
      {
        try
        {
          // The try also covers local processing, so an exception while building records or shifts
          // clears the proxy and repeats the service call too.
          getDriverDataResult = DigitalSmartManagerWcf.GetDriverData(request);

          // The analysis output is built only when the server returns analysis info. Its daily
          // records and shifts run from the analysis start date to now and come from the card's
          // master file; the server supplies only the journey type for the tacho records.
          if (getDriverDataResult.AnalysisInfo != null)
          {
            analysedCardDownloadInfo = ReadOnly.DriverCardDownloadInfo.NewCardDownloadInfo(
              driverCardDownloadInfo.CardHolderFirstNames,
              driverCardDownloadInfo.CardHolderSurname,
              driverCardDownloadInfo.CardNumber);
            analysedCardDownloadInfo.DriverCardAnalysisInfo = getDriverDataResult.AnalysisInfo;
            analysedCardDownloadInfo.DailyRecords = DailyRecords.NewDailyRecordsBetweenDates(
              driverCardDownloadInfo.DriverCardMasterFile,
              analysedCardDownloadInfo.DriverCardAnalysisInfo.AnalysisFromDate,
              DateTime.UtcNow,
              createCompleteFixWeeks);
            analysedCardDownloadInfo.DriverShifts = Valvatec.Smartanalysis.Dtco.BusinessObjects.DriverShifts.GetDriverShiftsWithChildrenNew(
              driverCardDownloadInfo.DriverCardMasterFile,
              analysedCardDownloadInfo.DriverCardAnalysisInfo.AnalysisFromDate,
              DateTime.UtcNow);
            analysedCardDownloadInfo.TachoRecords = TachoRecords.NewTachoRecords(
              analysedCardDownloadInfo.DriverShifts,
              analysedCardDownloadInfo.UnknownVehicles,
              getDriverDataResult.DriverHomeDepotJourneyType);
          }
          else
          {
            analysedCardDownloadInfo = null;
          }

          // Built when the caller asks for it or the server mandates it; it copies identity,
          // depot, timestamp, file and name from the input and takes its flags and unknown
          // vehicles from the server result.
          if (request.IsSelectShiftsRequired || getDriverDataResult.MandateSelectShifts)
          {
            selectedShiftsCardDownloadInfo = ReadOnly.DriverCardDownloadInfo.NewCardDownloadInfo(
              driverCardDownloadInfo.CardHolderFirstNames,
              driverCardDownloadInfo.CardHolderSurname,
              driverCardDownloadInfo.CardNumber);
            selectedShiftsCardDownloadInfo.BureauId = driverCardDownloadInfo.BureauId;
            selectedShiftsCardDownloadInfo.DownloadDepotId = driverCardDownloadInfo.DownloadDepotId;
            selectedShiftsCardDownloadInfo.DownloadTimestampUtc = driverCardDownloadInfo.DownloadTimestampUtc;
            selectedShiftsCardDownloadInfo.DriverCardMasterFile = driverCardDownloadInfo.DriverCardMasterFile;
            selectedShiftsCardDownloadInfo.OriginalFilename = driverCardDownloadInfo.OriginalFilename;
            selectedShiftsCardDownloadInfo.UnknownVehicles = getDriverDataResult.UnknownVehicles;
            selectedShiftsCardDownloadInfo.DriverLatestDigitalChartDate = getDriverDataResult.DriverLatestChartDate;
            selectedShiftsCardDownloadInfo.IsAgencyDriver = getDriverDataResult.IsAgencyDriver;
            selectedShiftsCardDownloadInfo.IsNewDriver = getDriverDataResult.IsNewDriver;
            selectedShiftsCardDownloadInfo.MandateSelectShifts = getDriverDataResult.MandateSelectShifts;
            // Daily records here cover the whole card, unlike the dated range used for the
            // analysis output.
            selectedShiftsCardDownloadInfo.DailyRecords = DailyRecords.NewDailyRecords(driverCardDownloadInfo.DriverCardMasterFile);
            // Shifts are taken from the earliest date on the card rather than from the analysis
            // start date. A card without activity days has none.
            if (driverCardDownloadInfo.AllDates.Length > 0)
            {
              selectedShiftsCardDownloadInfo.DriverShifts = Valvatec.Smartanalysis.Dtco.BusinessObjects.DriverShifts.GetDriverShiftsWithChildrenNew(driverCardDownloadInfo.DriverCardMasterFile, driverCardDownloadInfo.AllDates[0], DateTime.UtcNow);
              selectedShiftsCardDownloadInfo.TachoRecords = TachoRecords.NewTachoRecords(selectedShiftsCardDownloadInfo.DriverShifts, selectedShiftsCardDownloadInfo.UnknownVehicles, getDriverDataResult.DriverHomeDepotJourneyType);
            }
          }
          else
          {
            selectedShiftsCardDownloadInfo = null;
          }
          done = true;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            if (ex.InnerException.Message.Contains("locked"))
            {
              // A lock or validation failure raises the matching event and returns with null
              // outputs instead of throwing, so the caller sees no exception in these cases.
              OnUserAccountLocked();
              getDriverDataResult = new GetDriverDataResult()
              {
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              //...and return immediately
              analysedCardDownloadInfo = null;
              selectedShiftsCardDownloadInfo = null;
              return;
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              OnUserNotAuthenticated();
              getDriverDataResult = new GetDriverDataResult()
              {
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              //...and return immediately
              analysedCardDownloadInfo = null;
              selectedShiftsCardDownloadInfo = null;
              return;
            }

          }
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            getDriverDataResult = new GetDriverDataResult()
            {
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            //...and rethrow, so the caller learns of the failure
            analysedCardDownloadInfo = null;
            selectedShiftsCardDownloadInfo = null;
            throw;
          }
        }
        catch (Exception ex)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            getDriverDataResult = new GetDriverDataResult()
            {
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            //...and rethrow, so the caller learns of the failure
            analysedCardDownloadInfo = null;
            selectedShiftsCardDownloadInfo = null;
            throw;
          }
        }
      }
    }

    /// <summary>
    /// Starts the is-new-driver lookup and returns without waiting for it. The result arrives
    /// through GetIsNewDriverAsyncCompleted, and callers can poll the two flags, which are reset
    /// here first.
    /// </summary>
    public void GetIsNewDriverAsync(int depotId, string ownerIdentifier, int issuingMemberState)
    {
      HasGetIsNewDriverAsyncCompleted = false;
      HasGetIsNewDriverAsyncErrored = false;

      GetIsNewDriverRequest request = new GetIsNewDriverRequest();
      request.DownloadDepotId = depotId;
      request.OwnerIdentifier = ownerIdentifier;
      request.IssuingMemberStateId = issuingMemberState;

      // The proxy is read once, and the same instance is passed as the async state so that the
      // completion callback ends the call on the proxy that began it.
      DigitalSmartManagerServiceClient client = DigitalSmartManagerWcf;

      int tries = 0;

      while (tries++ <= _retryCountLimit)
      {
        try
        {
          // Only exceptions thrown while starting the call are caught here; failures during the
          // call itself surface in GetIsNewDriverAsyncComplete.
          client.BeginGetIsNewDriver(request, new AsyncCallback(GetIsNewDriverAsyncComplete), client);
          break;
        }
        catch (EndpointNotFoundException ex)
        {
          // The errored flag is set only when a WebException is unwrapped; a bare endpoint failure
          // is rethrown with the flag still false.
          if (ex.InnerException is WebException)
          {
            HasGetIsNewDriverAsyncErrored = true;
            throw ex.InnerException;
          }
          throw;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            if (ex.InnerException.Message.Contains("locked"))
            {
              //Clear service proxy
              ClearServiceProxy();
              //Update account status
              _userAccountLocked = true;

              HasGetIsNewDriverAsyncErrored = true;

              return;
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              //Clear service proxy
              ClearServiceProxy();
              //Update account status
              _userAccountLocked = false;

              HasGetIsNewDriverAsyncErrored = true;

              return;
            }
          }
          //Clear service proxy
          ClearServiceProxy();
          if (tries >= _retryCountLimit)
          {
            HasGetIsNewDriverAsyncErrored = true;

            return;
          }

        }
        catch (Exception)
        {
          //Clear service proxy
          ClearServiceProxy();
          if (tries >= _retryCountLimit)
          {
            HasGetIsNewDriverAsyncErrored = true;
          }
        }
      }

    }

    void GetIsNewDriverAsyncComplete(IAsyncResult result)
    {
      try
      {
        // The completed flag is set only after subscribers have run. If EndGetIsNewDriver or a
        // handler throws, the errored flag is set and the exception is not passed on, as the
        // callback thread has no caller to handle it.
        OnGetIsNewDriverAsyncCompleted(this, ((DigitalSmartManagerServiceClient)result.AsyncState).EndGetIsNewDriver(result));
        HasGetIsNewDriverAsyncCompleted = true;
      }
      catch (Exception)
      {
        HasGetIsNewDriverAsyncErrored = true;
      }
    }

    /// <summary>
    /// Both flags are reset to false by each GetIsNewDriverAsync call. The completed flag is set
    /// only after the completion event's handlers return; the errored flag is set by the failure
    /// paths that start or finish the call.
    /// </summary>
    public bool HasGetIsNewDriverAsyncCompleted { get; private set; }
    public bool HasGetIsNewDriverAsyncErrored { get; private set; }

    /// <summary>
    /// Uses the same retry pattern as GetMessages. Failure results have Sucessfull false; the lock
    /// and validation branches hold the inner fault, while the last-pass branches hold the outer
    /// exception.
    /// </summary>
    public AcknowledgeMessageResult AcknowledgeMessage(Int64 userMessageId)
    {
      AcknowledgeMessageRequest request = new AcknowledgeMessageRequest() { UserMessageId = userMessageId };
      AcknowledgeMessageResult result = null;

      int tries = 0;
      bool done = false;

      while (!done && tries++ <= _retryCountLimit)
      {
        try
        {
          result = DigitalSmartManagerWcf.AcknowledgeMessage(request);
          done = true;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            if (ex.InnerException.Message.Contains("locked"))
            {
              OnUserAccountLocked();
              result = new AcknowledgeMessageResult()
              {
                Sucessfull = false,
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              return result;
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              OnUserNotAuthenticated();
              result = new AcknowledgeMessageResult()
              {
                Sucessfull = false,
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              return result;
            }

          }
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            result = new AcknowledgeMessageResult()
            {
              Sucessfull = false,
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
        catch (Exception ex)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            result = new AcknowledgeMessageResult()
            {
              Sucessfull = false,
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
      }
      return result;
    }

    /// <summary>
    /// Every failure result carries an empty Messages array rather than null, so callers can
    /// enumerate it without a null check.
    /// </summary>
    public GetMessagesResult GetMessages(int userId, string version)
    {
      GetMessagesRequest request = new GetMessagesRequest() { UserId = userId, Version = version };
      GetMessagesResult result = null;

      int tries = 0;
      bool done = false;

      while (!done && tries++ <= _retryCountLimit)
      {
        try
        {
          result = DigitalSmartManagerWcf.GetMessages(request);
          done = true;
        }
        catch (MessageSecurityException ex)
        {
          if (ex.InnerException is FaultException)
          {
            if (ex.InnerException.Message.Contains("locked"))
            {
              OnUserAccountLocked();
              result = new GetMessagesResult()
              {
                Messages = new MessageInfo[0],
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              return result;
            }
            else if (ex.InnerException.Message.Contains("could not be validated"))
            {
              OnUserNotAuthenticated();
              result = new GetMessagesResult()
              {
                Messages = new MessageInfo[0],
                ErrorInformation = new ErrorInfo()
                {
                  ApplicationExceptions = new object[] { ex.InnerException }
                }
              };
              return result;
            }

          }
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            result = new GetMessagesResult()
            {
              Messages = new MessageInfo[0],
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
        catch (Exception ex)
        {
          //Clear service proxy
          ClearServiceProxy();
          //Last chance - updated result cache with failure information.
          if (tries >= _retryCountLimit)
          {
            result = new GetMessagesResult()
            {
              Messages = new MessageInfo[0],
              ErrorInformation = new ErrorInfo()
              {
                ApplicationExceptions = new object[] { ex }
              }
            };
            return result;
          }
        }
      }
      return result;
    }

    /// <summary>
    /// Returns the id the agent gives the queued request; sending happens later through automatic
    /// dispatch, with progress reported by the upload events. The agent exists only after a
    /// successful AuthenticateUser.
    /// </summary>
    public Guid QueueSmartcardUpload(QueueUploadRequest cardUploadRequest)
    {
      return _digitalSmartManagerServiceDisconnectedAgent.QueueSmartcardUpload(cardUploadRequest);
    }

    public Guid QueueVuUpload(QueueUploadRequest vuUploadRequest)
    {
      return _digitalSmartManagerServiceDisconnectedAgent.QueueVuUpload(vuUploadRequest);
    }

    /// <summary>
    /// Delegates to the request manager, which exists only after a successful AuthenticateUser.
    /// </summary>
    public void RequeueDeadLetterRequests()
    {
      _disconnectedAgentRequestManager.RequeueDeadLetterRequests();
    }

    #endregion

    #region On Event Methods
    /// <summary>
    /// Called by the retry loops in CheckConnection, DoDriverCardAnalysis, AcknowledgeMessage and
    /// GetMessages; clearing the proxy here means the next service call builds a new one.
    /// </summary>
    void OnUserAccountLocked()
    {
      _userAccountLocked = true;
      ClearServiceProxy();

      if (UserAccountLocked != null) UserAccountLocked(this, new EventArgs());
    }
    /// <summary>
    /// Leaves the locked flag unchanged, unlike OnUserAccountLocked.
    /// </summary>
    void OnUserNotAuthenticated()
    {
      ClearServiceProxy();

      if (UserNotAuthenticated != null) UserNotAuthenticated(this, new EventArgs());
    }

    /// <summary>
    /// These raisers check for subscribers and pass the sender through unchanged; every caller in
    /// this class passes this.
    /// </summary>
    void OnOnlineStatusChanged(object sender, OnlineStatusChangedEventArgs e)
    {
      if (OnlineStatusChanged != null)
        OnlineStatusChanged(sender, e);
    }

    void OnUploadEnqueued(object sender, UploadRequestEventArgs e)
    {
      if (UploadEnqueued != null)
        UploadEnqueued(sender, e);
    }

    void OnUploadDispatched(object sender, UploadRequestEventArgs e)
    {
      if (UploadDispatched != null)
        UploadDispatched(sender, e);
    }

    void OnUploadCompleted(object sender, UploadRequestEventArgs e)
    {
      if (UploadCompleted != null)
        UploadCompleted(sender, e);
    }

    void OnUploadFailed(object sender, UploadRequestEventArgs e)
    {
      if (UploadFailed != null)
        UploadFailed(sender, e);
    }

    void OnGetIsNewDriverAsyncCompleted(object sender, GetIsNewDriverResult result)
    {
      if (GetIsNewDriverAsyncCompleted != null)
        GetIsNewDriverAsyncCompleted(sender, result);
    }

    #endregion
  }
}
