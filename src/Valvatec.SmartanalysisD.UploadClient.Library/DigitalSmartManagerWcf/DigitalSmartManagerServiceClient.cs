namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.ServiceModel;
    using System.ComponentModel;
    using System.Net.Security;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class DigitalSmartManagerServiceClient : System.ServiceModel.ClientBase<IDigitalSmartManagerService>, IDigitalSmartManagerService {
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginQueueSmartcardUploadDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndQueueSmartcardUploadDelegate;
        
        private System.Threading.SendOrPostCallback onQueueSmartcardUploadCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginQueueVuUploadDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndQueueVuUploadDelegate;
        
        private System.Threading.SendOrPostCallback onQueueVuUploadCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginAuthenticateUserDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndAuthenticateUserDelegate;
        
        private System.Threading.SendOrPostCallback onAuthenticateUserCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetJourneyTypeForDepotDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetJourneyTypeForDepotDelegate;
        
        private System.Threading.SendOrPostCallback onGetJourneyTypeForDepotCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginCheckConnectionDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndCheckConnectionDelegate;
        
        private System.Threading.SendOrPostCallback onCheckConnectionCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetUnknownVehiclesDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetUnknownVehiclesDelegate;
        
        private System.Threading.SendOrPostCallback onGetUnknownVehiclesCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetLatestChartDateForDriverDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetLatestChartDateForDriverDelegate;
        
        private System.Threading.SendOrPostCallback onGetLatestChartDateForDriverCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetDriverAlertListDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetDriverAlertListDelegate;
        
        private System.Threading.SendOrPostCallback onGetDriverAlertListCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetDriverDataDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetDriverDataDelegate;
        
        private System.Threading.SendOrPostCallback onGetDriverDataCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetIsNewDriverDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetIsNewDriverDelegate;
        
        private System.Threading.SendOrPostCallback onGetIsNewDriverCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetAnalysisDataForDebugDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetAnalysisDataForDebugDelegate;
        
        private System.Threading.SendOrPostCallback onGetAnalysisDataForDebugCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginAcknowledgeMessageDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndAcknowledgeMessageDelegate;
        
        private System.Threading.SendOrPostCallback onAcknowledgeMessageCompletedDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate onBeginGetMessagesDelegate;
        
        private System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate onEndGetMessagesDelegate;
        
        private System.Threading.SendOrPostCallback onGetMessagesCompletedDelegate;
        
        public DigitalSmartManagerServiceClient() {
        }
        
        public DigitalSmartManagerServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public DigitalSmartManagerServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DigitalSmartManagerServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DigitalSmartManagerServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public event System.EventHandler<QueueSmartcardUploadCompletedEventArgs> QueueSmartcardUploadCompleted;
        
        public event System.EventHandler<QueueVuUploadCompletedEventArgs> QueueVuUploadCompleted;
        
        public event System.EventHandler<AuthenticateUserCompletedEventArgs> AuthenticateUserCompleted;
        
        public event System.EventHandler<GetJourneyTypeForDepotCompletedEventArgs> GetJourneyTypeForDepotCompleted;
        
        public event System.EventHandler<CheckConnectionCompletedEventArgs> CheckConnectionCompleted;
        
        public event System.EventHandler<GetUnknownVehiclesCompletedEventArgs> GetUnknownVehiclesCompleted;
        
        public event System.EventHandler<GetLatestChartDateForDriverCompletedEventArgs> GetLatestChartDateForDriverCompleted;
        
        public event System.EventHandler<GetDriverAlertListCompletedEventArgs> GetDriverAlertListCompleted;
        
        public event System.EventHandler<GetDriverDataCompletedEventArgs> GetDriverDataCompleted;
        
        public event System.EventHandler<GetIsNewDriverCompletedEventArgs> GetIsNewDriverCompleted;
        
        public event System.EventHandler<GetAnalysisDataForDebugCompletedEventArgs> GetAnalysisDataForDebugCompleted;
        
        public event System.EventHandler<AcknowledgeMessageCompletedEventArgs> AcknowledgeMessageCompleted;
        
        public event System.EventHandler<GetMessagesCompletedEventArgs> GetMessagesCompleted;
        
        public QueueUploadResult QueueSmartcardUpload(QueueUploadRequest request) {
            return base.Channel.QueueSmartcardUpload(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginQueueSmartcardUpload(QueueUploadRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginQueueSmartcardUpload(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public QueueUploadResult EndQueueSmartcardUpload(System.IAsyncResult result) {
            return base.Channel.EndQueueSmartcardUpload(result);
        }
        
        private System.IAsyncResult OnBeginQueueSmartcardUpload(object[] inValues, System.AsyncCallback callback, object asyncState) {
            QueueUploadRequest request = ((QueueUploadRequest)(inValues[0]));
            return this.BeginQueueSmartcardUpload(request, callback, asyncState);
        }
        
        private object[] OnEndQueueSmartcardUpload(System.IAsyncResult result) {
            QueueUploadResult retVal = this.EndQueueSmartcardUpload(result);
            return new object[] {
                    retVal};
        }
        
        private void OnQueueSmartcardUploadCompleted(object state) {
            if ((this.QueueSmartcardUploadCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.QueueSmartcardUploadCompleted(this, new QueueSmartcardUploadCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void QueueSmartcardUploadAsync(QueueUploadRequest request) {
            this.QueueSmartcardUploadAsync(request, null);
        }
        
        public void QueueSmartcardUploadAsync(QueueUploadRequest request, object userState) {
            if ((this.onBeginQueueSmartcardUploadDelegate == null)) {
                this.onBeginQueueSmartcardUploadDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginQueueSmartcardUpload);
            }
            if ((this.onEndQueueSmartcardUploadDelegate == null)) {
                this.onEndQueueSmartcardUploadDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndQueueSmartcardUpload);
            }
            if ((this.onQueueSmartcardUploadCompletedDelegate == null)) {
                this.onQueueSmartcardUploadCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnQueueSmartcardUploadCompleted);
            }
            base.InvokeAsync(this.onBeginQueueSmartcardUploadDelegate, new object[] {
                        request}, this.onEndQueueSmartcardUploadDelegate, this.onQueueSmartcardUploadCompletedDelegate, userState);
        }
        
        public QueueUploadResult QueueVuUpload(QueueUploadRequest request) {
            return base.Channel.QueueVuUpload(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginQueueVuUpload(QueueUploadRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginQueueVuUpload(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public QueueUploadResult EndQueueVuUpload(System.IAsyncResult result) {
            return base.Channel.EndQueueVuUpload(result);
        }
        
        private System.IAsyncResult OnBeginQueueVuUpload(object[] inValues, System.AsyncCallback callback, object asyncState) {
            QueueUploadRequest request = ((QueueUploadRequest)(inValues[0]));
            return this.BeginQueueVuUpload(request, callback, asyncState);
        }
        
        private object[] OnEndQueueVuUpload(System.IAsyncResult result) {
            QueueUploadResult retVal = this.EndQueueVuUpload(result);
            return new object[] {
                    retVal};
        }
        
        private void OnQueueVuUploadCompleted(object state) {
            if ((this.QueueVuUploadCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.QueueVuUploadCompleted(this, new QueueVuUploadCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void QueueVuUploadAsync(QueueUploadRequest request) {
            this.QueueVuUploadAsync(request, null);
        }
        
        public void QueueVuUploadAsync(QueueUploadRequest request, object userState) {
            if ((this.onBeginQueueVuUploadDelegate == null)) {
                this.onBeginQueueVuUploadDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginQueueVuUpload);
            }
            if ((this.onEndQueueVuUploadDelegate == null)) {
                this.onEndQueueVuUploadDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndQueueVuUpload);
            }
            if ((this.onQueueVuUploadCompletedDelegate == null)) {
                this.onQueueVuUploadCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnQueueVuUploadCompleted);
            }
            base.InvokeAsync(this.onBeginQueueVuUploadDelegate, new object[] {
                        request}, this.onEndQueueVuUploadDelegate, this.onQueueVuUploadCompletedDelegate, userState);
        }
        
        public AuthenticateUserResult AuthenticateUser(AuthenticateUserRequest request) {
            return base.Channel.AuthenticateUser(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginAuthenticateUser(AuthenticateUserRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAuthenticateUser(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public AuthenticateUserResult EndAuthenticateUser(System.IAsyncResult result) {
            return base.Channel.EndAuthenticateUser(result);
        }
        
        private System.IAsyncResult OnBeginAuthenticateUser(object[] inValues, System.AsyncCallback callback, object asyncState) {
            AuthenticateUserRequest request = ((AuthenticateUserRequest)(inValues[0]));
            return this.BeginAuthenticateUser(request, callback, asyncState);
        }
        
        private object[] OnEndAuthenticateUser(System.IAsyncResult result) {
            AuthenticateUserResult retVal = this.EndAuthenticateUser(result);
            return new object[] {
                    retVal};
        }
        
        private void OnAuthenticateUserCompleted(object state) {
            if ((this.AuthenticateUserCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.AuthenticateUserCompleted(this, new AuthenticateUserCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void AuthenticateUserAsync(AuthenticateUserRequest request) {
            this.AuthenticateUserAsync(request, null);
        }
        
        public void AuthenticateUserAsync(AuthenticateUserRequest request, object userState) {
            if ((this.onBeginAuthenticateUserDelegate == null)) {
                this.onBeginAuthenticateUserDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginAuthenticateUser);
            }
            if ((this.onEndAuthenticateUserDelegate == null)) {
                this.onEndAuthenticateUserDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndAuthenticateUser);
            }
            if ((this.onAuthenticateUserCompletedDelegate == null)) {
                this.onAuthenticateUserCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAuthenticateUserCompleted);
            }
            base.InvokeAsync(this.onBeginAuthenticateUserDelegate, new object[] {
                        request}, this.onEndAuthenticateUserDelegate, this.onAuthenticateUserCompletedDelegate, userState);
        }
        
        public GetJourneyTypeForDepotResult GetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request) {
            return base.Channel.GetJourneyTypeForDepot(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetJourneyTypeForDepot(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetJourneyTypeForDepotResult EndGetJourneyTypeForDepot(System.IAsyncResult result) {
            return base.Channel.EndGetJourneyTypeForDepot(result);
        }
        
        private System.IAsyncResult OnBeginGetJourneyTypeForDepot(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetJourneyTypeForDepotRequest request = ((GetJourneyTypeForDepotRequest)(inValues[0]));
            return this.BeginGetJourneyTypeForDepot(request, callback, asyncState);
        }
        
        private object[] OnEndGetJourneyTypeForDepot(System.IAsyncResult result) {
            GetJourneyTypeForDepotResult retVal = this.EndGetJourneyTypeForDepot(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetJourneyTypeForDepotCompleted(object state) {
            if ((this.GetJourneyTypeForDepotCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetJourneyTypeForDepotCompleted(this, new GetJourneyTypeForDepotCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetJourneyTypeForDepotAsync(GetJourneyTypeForDepotRequest request) {
            this.GetJourneyTypeForDepotAsync(request, null);
        }
        
        public void GetJourneyTypeForDepotAsync(GetJourneyTypeForDepotRequest request, object userState) {
            if ((this.onBeginGetJourneyTypeForDepotDelegate == null)) {
                this.onBeginGetJourneyTypeForDepotDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetJourneyTypeForDepot);
            }
            if ((this.onEndGetJourneyTypeForDepotDelegate == null)) {
                this.onEndGetJourneyTypeForDepotDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetJourneyTypeForDepot);
            }
            if ((this.onGetJourneyTypeForDepotCompletedDelegate == null)) {
                this.onGetJourneyTypeForDepotCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetJourneyTypeForDepotCompleted);
            }
            base.InvokeAsync(this.onBeginGetJourneyTypeForDepotDelegate, new object[] {
                        request}, this.onEndGetJourneyTypeForDepotDelegate, this.onGetJourneyTypeForDepotCompletedDelegate, userState);
        }
        
        public CheckConnectionResult CheckConnection(CheckConnectionRequest request) {
            return base.Channel.CheckConnection(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginCheckConnection(CheckConnectionRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginCheckConnection(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public CheckConnectionResult EndCheckConnection(System.IAsyncResult result) {
            return base.Channel.EndCheckConnection(result);
        }
        
        private System.IAsyncResult OnBeginCheckConnection(object[] inValues, System.AsyncCallback callback, object asyncState) {
            CheckConnectionRequest request = ((CheckConnectionRequest)(inValues[0]));
            return this.BeginCheckConnection(request, callback, asyncState);
        }
        
        private object[] OnEndCheckConnection(System.IAsyncResult result) {
            CheckConnectionResult retVal = this.EndCheckConnection(result);
            return new object[] {
                    retVal};
        }
        
        private void OnCheckConnectionCompleted(object state) {
            if ((this.CheckConnectionCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.CheckConnectionCompleted(this, new CheckConnectionCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void CheckConnectionAsync(CheckConnectionRequest request) {
            this.CheckConnectionAsync(request, null);
        }
        
        public void CheckConnectionAsync(CheckConnectionRequest request, object userState) {
            if ((this.onBeginCheckConnectionDelegate == null)) {
                this.onBeginCheckConnectionDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginCheckConnection);
            }
            if ((this.onEndCheckConnectionDelegate == null)) {
                this.onEndCheckConnectionDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndCheckConnection);
            }
            if ((this.onCheckConnectionCompletedDelegate == null)) {
                this.onCheckConnectionCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCheckConnectionCompleted);
            }
            base.InvokeAsync(this.onBeginCheckConnectionDelegate, new object[] {
                        request}, this.onEndCheckConnectionDelegate, this.onCheckConnectionCompletedDelegate, userState);
        }
        
        public GetUnknownVehiclesResult GetUnknownVehicles(GetUnknownVehiclesRequest request) {
            return base.Channel.GetUnknownVehicles(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetUnknownVehicles(GetUnknownVehiclesRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetUnknownVehicles(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetUnknownVehiclesResult EndGetUnknownVehicles(System.IAsyncResult result) {
            return base.Channel.EndGetUnknownVehicles(result);
        }
        
        private System.IAsyncResult OnBeginGetUnknownVehicles(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetUnknownVehiclesRequest request = ((GetUnknownVehiclesRequest)(inValues[0]));
            return this.BeginGetUnknownVehicles(request, callback, asyncState);
        }
        
        private object[] OnEndGetUnknownVehicles(System.IAsyncResult result) {
            GetUnknownVehiclesResult retVal = this.EndGetUnknownVehicles(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetUnknownVehiclesCompleted(object state) {
            if ((this.GetUnknownVehiclesCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetUnknownVehiclesCompleted(this, new GetUnknownVehiclesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetUnknownVehiclesAsync(GetUnknownVehiclesRequest request) {
            this.GetUnknownVehiclesAsync(request, null);
        }
        
        public void GetUnknownVehiclesAsync(GetUnknownVehiclesRequest request, object userState) {
            if ((this.onBeginGetUnknownVehiclesDelegate == null)) {
                this.onBeginGetUnknownVehiclesDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetUnknownVehicles);
            }
            if ((this.onEndGetUnknownVehiclesDelegate == null)) {
                this.onEndGetUnknownVehiclesDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetUnknownVehicles);
            }
            if ((this.onGetUnknownVehiclesCompletedDelegate == null)) {
                this.onGetUnknownVehiclesCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetUnknownVehiclesCompleted);
            }
            base.InvokeAsync(this.onBeginGetUnknownVehiclesDelegate, new object[] {
                        request}, this.onEndGetUnknownVehiclesDelegate, this.onGetUnknownVehiclesCompletedDelegate, userState);
        }
        
        public GetLatestChartDateForDriverResult GetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request) {
            return base.Channel.GetLatestChartDateForDriver(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetLatestChartDateForDriver(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetLatestChartDateForDriverResult EndGetLatestChartDateForDriver(System.IAsyncResult result) {
            return base.Channel.EndGetLatestChartDateForDriver(result);
        }
        
        private System.IAsyncResult OnBeginGetLatestChartDateForDriver(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetLatestChartDateForDriverRequest request = ((GetLatestChartDateForDriverRequest)(inValues[0]));
            return this.BeginGetLatestChartDateForDriver(request, callback, asyncState);
        }
        
        private object[] OnEndGetLatestChartDateForDriver(System.IAsyncResult result) {
            GetLatestChartDateForDriverResult retVal = this.EndGetLatestChartDateForDriver(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetLatestChartDateForDriverCompleted(object state) {
            if ((this.GetLatestChartDateForDriverCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetLatestChartDateForDriverCompleted(this, new GetLatestChartDateForDriverCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetLatestChartDateForDriverAsync(GetLatestChartDateForDriverRequest request) {
            this.GetLatestChartDateForDriverAsync(request, null);
        }
        
        public void GetLatestChartDateForDriverAsync(GetLatestChartDateForDriverRequest request, object userState) {
            if ((this.onBeginGetLatestChartDateForDriverDelegate == null)) {
                this.onBeginGetLatestChartDateForDriverDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetLatestChartDateForDriver);
            }
            if ((this.onEndGetLatestChartDateForDriverDelegate == null)) {
                this.onEndGetLatestChartDateForDriverDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetLatestChartDateForDriver);
            }
            if ((this.onGetLatestChartDateForDriverCompletedDelegate == null)) {
                this.onGetLatestChartDateForDriverCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetLatestChartDateForDriverCompleted);
            }
            base.InvokeAsync(this.onBeginGetLatestChartDateForDriverDelegate, new object[] {
                        request}, this.onEndGetLatestChartDateForDriverDelegate, this.onGetLatestChartDateForDriverCompletedDelegate, userState);
        }
        
        public GetDriverAlertListResult GetDriverAlertList(GetDriverAlertListRequest request) {
            return base.Channel.GetDriverAlertList(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetDriverAlertList(GetDriverAlertListRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetDriverAlertList(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetDriverAlertListResult EndGetDriverAlertList(System.IAsyncResult result) {
            return base.Channel.EndGetDriverAlertList(result);
        }
        
        private System.IAsyncResult OnBeginGetDriverAlertList(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetDriverAlertListRequest request = ((GetDriverAlertListRequest)(inValues[0]));
            return this.BeginGetDriverAlertList(request, callback, asyncState);
        }
        
        private object[] OnEndGetDriverAlertList(System.IAsyncResult result) {
            GetDriverAlertListResult retVal = this.EndGetDriverAlertList(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetDriverAlertListCompleted(object state) {
            if ((this.GetDriverAlertListCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetDriverAlertListCompleted(this, new GetDriverAlertListCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetDriverAlertListAsync(GetDriverAlertListRequest request) {
            this.GetDriverAlertListAsync(request, null);
        }
        
        public void GetDriverAlertListAsync(GetDriverAlertListRequest request, object userState) {
            if ((this.onBeginGetDriverAlertListDelegate == null)) {
                this.onBeginGetDriverAlertListDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetDriverAlertList);
            }
            if ((this.onEndGetDriverAlertListDelegate == null)) {
                this.onEndGetDriverAlertListDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetDriverAlertList);
            }
            if ((this.onGetDriverAlertListCompletedDelegate == null)) {
                this.onGetDriverAlertListCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetDriverAlertListCompleted);
            }
            base.InvokeAsync(this.onBeginGetDriverAlertListDelegate, new object[] {
                        request}, this.onEndGetDriverAlertListDelegate, this.onGetDriverAlertListCompletedDelegate, userState);
        }
        
        public GetDriverDataResult GetDriverData(GetDriverDataRequest request) {
            return base.Channel.GetDriverData(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetDriverData(GetDriverDataRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetDriverData(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetDriverDataResult EndGetDriverData(System.IAsyncResult result) {
            return base.Channel.EndGetDriverData(result);
        }
        
        private System.IAsyncResult OnBeginGetDriverData(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetDriverDataRequest request = ((GetDriverDataRequest)(inValues[0]));
            return this.BeginGetDriverData(request, callback, asyncState);
        }
        
        private object[] OnEndGetDriverData(System.IAsyncResult result) {
            GetDriverDataResult retVal = this.EndGetDriverData(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetDriverDataCompleted(object state) {
            if ((this.GetDriverDataCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetDriverDataCompleted(this, new GetDriverDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetDriverDataAsync(GetDriverDataRequest request) {
            this.GetDriverDataAsync(request, null);
        }
        
        public void GetDriverDataAsync(GetDriverDataRequest request, object userState) {
            if ((this.onBeginGetDriverDataDelegate == null)) {
                this.onBeginGetDriverDataDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetDriverData);
            }
            if ((this.onEndGetDriverDataDelegate == null)) {
                this.onEndGetDriverDataDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetDriverData);
            }
            if ((this.onGetDriverDataCompletedDelegate == null)) {
                this.onGetDriverDataCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetDriverDataCompleted);
            }
            base.InvokeAsync(this.onBeginGetDriverDataDelegate, new object[] {
                        request}, this.onEndGetDriverDataDelegate, this.onGetDriverDataCompletedDelegate, userState);
        }
        
        public GetIsNewDriverResult GetIsNewDriver(GetIsNewDriverRequest request) {
            return base.Channel.GetIsNewDriver(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetIsNewDriver(GetIsNewDriverRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetIsNewDriver(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetIsNewDriverResult EndGetIsNewDriver(System.IAsyncResult result) {
            return base.Channel.EndGetIsNewDriver(result);
        }
        
        private System.IAsyncResult OnBeginGetIsNewDriver(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetIsNewDriverRequest request = ((GetIsNewDriverRequest)(inValues[0]));
            return this.BeginGetIsNewDriver(request, callback, asyncState);
        }
        
        private object[] OnEndGetIsNewDriver(System.IAsyncResult result) {
            GetIsNewDriverResult retVal = this.EndGetIsNewDriver(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetIsNewDriverCompleted(object state) {
            if ((this.GetIsNewDriverCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetIsNewDriverCompleted(this, new GetIsNewDriverCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetIsNewDriverAsync(GetIsNewDriverRequest request) {
            this.GetIsNewDriverAsync(request, null);
        }
        
        public void GetIsNewDriverAsync(GetIsNewDriverRequest request, object userState) {
            if ((this.onBeginGetIsNewDriverDelegate == null)) {
                this.onBeginGetIsNewDriverDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetIsNewDriver);
            }
            if ((this.onEndGetIsNewDriverDelegate == null)) {
                this.onEndGetIsNewDriverDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetIsNewDriver);
            }
            if ((this.onGetIsNewDriverCompletedDelegate == null)) {
                this.onGetIsNewDriverCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetIsNewDriverCompleted);
            }
            base.InvokeAsync(this.onBeginGetIsNewDriverDelegate, new object[] {
                        request}, this.onEndGetIsNewDriverDelegate, this.onGetIsNewDriverCompletedDelegate, userState);
        }
        
        public GetAnalysisDataForDebugResult GetAnalysisDataForDebug(GetDriverDataRequest request) {
            return base.Channel.GetAnalysisDataForDebug(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetAnalysisDataForDebug(GetDriverDataRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetAnalysisDataForDebug(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetAnalysisDataForDebugResult EndGetAnalysisDataForDebug(System.IAsyncResult result) {
            return base.Channel.EndGetAnalysisDataForDebug(result);
        }
        
        private System.IAsyncResult OnBeginGetAnalysisDataForDebug(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetDriverDataRequest request = ((GetDriverDataRequest)(inValues[0]));
            return this.BeginGetAnalysisDataForDebug(request, callback, asyncState);
        }
        
        private object[] OnEndGetAnalysisDataForDebug(System.IAsyncResult result) {
            GetAnalysisDataForDebugResult retVal = this.EndGetAnalysisDataForDebug(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetAnalysisDataForDebugCompleted(object state) {
            if ((this.GetAnalysisDataForDebugCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetAnalysisDataForDebugCompleted(this, new GetAnalysisDataForDebugCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetAnalysisDataForDebugAsync(GetDriverDataRequest request) {
            this.GetAnalysisDataForDebugAsync(request, null);
        }
        
        public void GetAnalysisDataForDebugAsync(GetDriverDataRequest request, object userState) {
            if ((this.onBeginGetAnalysisDataForDebugDelegate == null)) {
                this.onBeginGetAnalysisDataForDebugDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetAnalysisDataForDebug);
            }
            if ((this.onEndGetAnalysisDataForDebugDelegate == null)) {
                this.onEndGetAnalysisDataForDebugDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetAnalysisDataForDebug);
            }
            if ((this.onGetAnalysisDataForDebugCompletedDelegate == null)) {
                this.onGetAnalysisDataForDebugCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetAnalysisDataForDebugCompleted);
            }
            base.InvokeAsync(this.onBeginGetAnalysisDataForDebugDelegate, new object[] {
                        request}, this.onEndGetAnalysisDataForDebugDelegate, this.onGetAnalysisDataForDebugCompletedDelegate, userState);
        }
        
        public AcknowledgeMessageResult AcknowledgeMessage(AcknowledgeMessageRequest request) {
            return base.Channel.AcknowledgeMessage(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginAcknowledgeMessage(AcknowledgeMessageRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAcknowledgeMessage(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public AcknowledgeMessageResult EndAcknowledgeMessage(System.IAsyncResult result) {
            return base.Channel.EndAcknowledgeMessage(result);
        }
        
        private System.IAsyncResult OnBeginAcknowledgeMessage(object[] inValues, System.AsyncCallback callback, object asyncState) {
            AcknowledgeMessageRequest request = ((AcknowledgeMessageRequest)(inValues[0]));
            return this.BeginAcknowledgeMessage(request, callback, asyncState);
        }
        
        private object[] OnEndAcknowledgeMessage(System.IAsyncResult result) {
            AcknowledgeMessageResult retVal = this.EndAcknowledgeMessage(result);
            return new object[] {
                    retVal};
        }
        
        private void OnAcknowledgeMessageCompleted(object state) {
            if ((this.AcknowledgeMessageCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.AcknowledgeMessageCompleted(this, new AcknowledgeMessageCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void AcknowledgeMessageAsync(AcknowledgeMessageRequest request) {
            this.AcknowledgeMessageAsync(request, null);
        }
        
        public void AcknowledgeMessageAsync(AcknowledgeMessageRequest request, object userState) {
            if ((this.onBeginAcknowledgeMessageDelegate == null)) {
                this.onBeginAcknowledgeMessageDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginAcknowledgeMessage);
            }
            if ((this.onEndAcknowledgeMessageDelegate == null)) {
                this.onEndAcknowledgeMessageDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndAcknowledgeMessage);
            }
            if ((this.onAcknowledgeMessageCompletedDelegate == null)) {
                this.onAcknowledgeMessageCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAcknowledgeMessageCompleted);
            }
            base.InvokeAsync(this.onBeginAcknowledgeMessageDelegate, new object[] {
                        request}, this.onEndAcknowledgeMessageDelegate, this.onAcknowledgeMessageCompletedDelegate, userState);
        }
        
        public GetMessagesResult GetMessages(GetMessagesRequest request) {
            return base.Channel.GetMessages(request);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public System.IAsyncResult BeginGetMessages(GetMessagesRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetMessages(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public GetMessagesResult EndGetMessages(System.IAsyncResult result) {
            return base.Channel.EndGetMessages(result);
        }
        
        private System.IAsyncResult OnBeginGetMessages(object[] inValues, System.AsyncCallback callback, object asyncState) {
            GetMessagesRequest request = ((GetMessagesRequest)(inValues[0]));
            return this.BeginGetMessages(request, callback, asyncState);
        }
        
        private object[] OnEndGetMessages(System.IAsyncResult result) {
            GetMessagesResult retVal = this.EndGetMessages(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetMessagesCompleted(object state) {
            if ((this.GetMessagesCompleted != null)) {
                System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<IDigitalSmartManagerService>.InvokeAsyncCompletedEventArgs)(state));
                this.GetMessagesCompleted(this, new GetMessagesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetMessagesAsync(GetMessagesRequest request) {
            this.GetMessagesAsync(request, null);
        }
        
        public void GetMessagesAsync(GetMessagesRequest request, object userState) {
            if ((this.onBeginGetMessagesDelegate == null)) {
                this.onBeginGetMessagesDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.BeginOperationDelegate(this.OnBeginGetMessages);
            }
            if ((this.onEndGetMessagesDelegate == null)) {
                this.onEndGetMessagesDelegate = new System.ServiceModel.ClientBase<IDigitalSmartManagerService>.EndOperationDelegate(this.OnEndGetMessages);
            }
            if ((this.onGetMessagesCompletedDelegate == null)) {
                this.onGetMessagesCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetMessagesCompleted);
            }
            base.InvokeAsync(this.onBeginGetMessagesDelegate, new object[] {
                        request}, this.onEndGetMessagesDelegate, this.onGetMessagesCompletedDelegate, userState);
        }
    }
}
