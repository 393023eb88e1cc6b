namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
  [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
  [System.ServiceModel.ServiceContractAttribute(Namespace = "http://wcf.tachoservice.example/", ConfigurationName = "DigitalSmartManagerWcf.IDigitalSmartManagerService")]
  public interface IDigitalSmartManagerService {

    // CODEGEN: Generating message contract since the operation QueueSmartcardUpload is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUpload", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUploadResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUploadReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUploadSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueSmartcardUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUpload", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueSmartcardUploadResponse")]
    System.IAsyncResult BeginQueueSmartcardUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult EndQueueSmartcardUpload(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation QueueVuUpload is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUpload", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUploadResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUploadReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUploadSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult QueueVuUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUpload", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/QueueVuUploadResponse")]
    System.IAsyncResult BeginQueueVuUpload(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult EndQueueVuUpload(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation AuthenticateUser is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUser", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUserResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUserReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUserSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult AuthenticateUser(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUser", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AuthenticateUserResponse")]
    System.IAsyncResult BeginAuthenticateUser(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult EndAuthenticateUser(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetJourneyTypeForDepot is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepot", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepotResp" +
        "onse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepotReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepotSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult GetJourneyTypeForDepot(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepot", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetJourneyTypeForDepotResp" +
        "onse")]
    System.IAsyncResult BeginGetJourneyTypeForDepot(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult EndGetJourneyTypeForDepot(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation CheckConnection is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnection", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnectionResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnectionReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnectionSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult CheckConnection(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnection", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/CheckConnectionResponse")]
    System.IAsyncResult BeginCheckConnection(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult EndCheckConnection(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetUnknownVehicles is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehicles", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehiclesResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehiclesReceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehiclesSenderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult GetUnknownVehicles(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest request);

    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehicles", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetUnknownVehiclesResponse")]
    System.IAsyncResult BeginGetUnknownVehicles(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest request, System.AsyncCallback callback, object asyncState);

    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult EndGetUnknownVehicles(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetLatestChartDateForDriver is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriver", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriver" +
        "Response")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriverRe" +
        "ceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriverSe" +
        "nderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult GetLatestChartDateForDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriver", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetLatestChartDateForDriver" +
        "Response")]
    System.IAsyncResult BeginGetLatestChartDateForDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult EndGetLatestChartDateForDriver(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetDriverAlertList is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertList", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertListRespo" +
        "nse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertListReceiv" +
        "erFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertListSenderFau" +
        "ltFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult GetDriverAlertList(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertList", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverAlertListRespo" +
        "nse")]
    System.IAsyncResult BeginGetDriverAlertList(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult EndGetDriverAlertList(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetDriverData is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverData", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverDataResponse" +
        "")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverDataReceiverFaul" +
        "tFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverDataSenderFaultFa" +
        "ult", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult GetDriverData(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverData", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetDriverDataResponse" +
        "")]
    System.IAsyncResult BeginGetDriverData(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult EndGetDriverData(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetIsNewDriver is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriver", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriverResp" +
        "onse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriverReceiver" +
        "FaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriverSenderFault" +
        "Fault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverResult GetIsNewDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriver", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetIsNewDriverResp" +
        "onse")]
    System.IAsyncResult BeginGetIsNewDriver(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverResult EndGetIsNewDriver(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetAnalysisDataForDebug is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForDebug", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForD" +
        "ebugResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForDebugRe" +
        "ceiverFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForDebugSe" +
        "nderFaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetAnalysisDataForDebugResult GetAnalysisDataForDebug(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForDebug", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetAnalysisDataForD" +
        "ebugResponse")]
    System.IAsyncResult BeginGetAnalysisDataForDebug(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetAnalysisDataForDebugResult EndGetAnalysisDataForDebug(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation AcknowledgeMessage is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessage", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessageRespo" +
        "nse")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessageRecei" +
        "verFaultFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessageSender" +
        "FaultFault", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageResult AcknowledgeMessage(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessage", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/AcknowledgeMessageRespo" +
        "nse")]
    System.IAsyncResult BeginAcknowledgeMessage(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageResult EndAcknowledgeMessage(System.IAsyncResult result);
    
    // CODEGEN: Generating message contract since the operation GetMessages is neither RPC nor document wrapped.
    [System.ServiceModel.OperationContractAttribute(Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessages", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessagesResponse" +
        "")]
    [System.ServiceModel.FaultContractAttribute(typeof(ReceiverFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessagesReceiverFaul" +
        "tFault", Name = "ReceiverFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    [System.ServiceModel.FaultContractAttribute(typeof(SenderFault), Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessagesSenderFaultFa" +
        "ult", Name = "SenderFault", Namespace = "http://schemas.tachoservice.example/wcf/2012/04")]
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesResult GetMessages(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesRequest request);
    
    [System.ServiceModel.OperationContractAttribute(AsyncPattern = true, Action = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessages", ReplyAction = "http://wcf.tachoservice.example/IDigitalSmartManagerService/GetMessagesResponse" +
        "")]
    System.IAsyncResult BeginGetMessages(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesRequest request, System.AsyncCallback callback, object asyncState);
    
    Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesResult EndGetMessages(System.IAsyncResult result);
  }
}
