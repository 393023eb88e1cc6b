namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="ErrorInfo", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerW" +
        "CF")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(DriverAlertInfo[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(DriverAlertInfo))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TachoRecordInfo[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TachoRecordInfo))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(DepotInfo))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(DriverCardAnalysisInfo))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AnalysisMessage[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AnalysisMessage))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(QueueUploadRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(BaseRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(QueueUploadResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(BaseResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AuthenticateUserRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AuthenticateUserResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetJourneyTypeForDepotRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetJourneyTypeForDepotResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(CheckConnectionRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(CheckConnectionResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetUnknownVehiclesRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetUnknownVehiclesResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetLatestChartDateForDriverRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetLatestChartDateForDriverResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetDriverAlertListRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetDriverAlertListResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetDriverDataRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetDriverDataResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetIsNewDriverRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetIsNewDriverResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetAnalysisDataForDebugResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AcknowledgeMessageRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AcknowledgeMessageResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetMessagesRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(GetMessagesResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.Collections.Generic.Stack<byte[]>))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Core.FieldManager.FieldDataManager))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(object[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(string[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(byte[][]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.Collections.Generic.Dictionary<int, DepotInfo>))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(int[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.MulticastDelegate))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.Delegate))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Core.BindableBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Core.MobileObject))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.ReadOnlyBase<MessageInfo>))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.ReadOnlyBase<DepotInfo>))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.ReadOnlyBase<DriverAlertInfo>))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.ComponentModel.PropertyChangedEventHandler))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(System.ComponentModel.PropertyChangingEventHandler))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(ContentType))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MessageCategory))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(ReceiverFault))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(SenderFault))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MessageInfo[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(MessageInfo))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Rules.BusinessRules))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Rules.BrokenRule[]))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Rules.BrokenRule))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Csla.Rules.RuleSeverity))]
    public class ErrorInfo : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private object[] ApplicationExceptionsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string[] MessagesField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public object[] ApplicationExceptions {
            get {
                return this.ApplicationExceptionsField;
            }
            set {
                if ((object.ReferenceEquals(this.ApplicationExceptionsField, value) != true)) {
                    this.ApplicationExceptionsField = value;
                    this.RaisePropertyChanged("ApplicationExceptions");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string[] Messages {
            get {
                return this.MessagesField;
            }
            set {
                if ((object.ReferenceEquals(this.MessagesField, value) != true)) {
                    this.MessagesField = value;
                    this.RaisePropertyChanged("Messages");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AuthenticateUserResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerWCF" +
        ".DataContracts")]
    public class AuthenticateUserResult : BaseResult {
        
        private bool IsAccountLockedField;
        
        private bool IsAuthenticatedField;
        
        private MessageInfo[] MessagesField;
        
        private System.Collections.Generic.Dictionary<int, DepotInfo> OperatorDepotsInfoField;
        
        private int[] PermissionIdsField;
        
        private string[] RoleIdsField;
        
        private int UserBureauIdField;
        
        private int UserIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsAccountLocked {
            get {
                return this.IsAccountLockedField;
            }
            set {
                if ((this.IsAccountLockedField.Equals(value) != true)) {
                    this.IsAccountLockedField = value;
                    this.RaisePropertyChanged("IsAccountLocked");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsAuthenticated {
            get {
                return this.IsAuthenticatedField;
            }
            set {
                if ((this.IsAuthenticatedField.Equals(value) != true)) {
                    this.IsAuthenticatedField = value;
                    this.RaisePropertyChanged("IsAuthenticated");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public MessageInfo[] Messages {
            get {
                return this.MessagesField;
            }
            set {
                if ((object.ReferenceEquals(this.MessagesField, value) != true)) {
                    this.MessagesField = value;
                    this.RaisePropertyChanged("Messages");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.Collections.Generic.Dictionary<int, DepotInfo> OperatorDepotsInfo {
            get {
                return this.OperatorDepotsInfoField;
            }
            set {
                if ((object.ReferenceEquals(this.OperatorDepotsInfoField, value) != true)) {
                    this.OperatorDepotsInfoField = value;
                    this.RaisePropertyChanged("OperatorDepotsInfo");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int[] PermissionIds {
            get {
                return this.PermissionIdsField;
            }
            set {
                if ((object.ReferenceEquals(this.PermissionIdsField, value) != true)) {
                    this.PermissionIdsField = value;
                    this.RaisePropertyChanged("PermissionIds");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string[] RoleIds {
            get {
                return this.RoleIdsField;
            }
            set {
                if ((object.ReferenceEquals(this.RoleIdsField, value) != true)) {
                    this.RoleIdsField = value;
                    this.RaisePropertyChanged("RoleIds");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int UserBureauId {
            get {
                return this.UserBureauIdField;
            }
            set {
                if ((this.UserBureauIdField.Equals(value) != true)) {
                    this.UserBureauIdField = value;
                    this.RaisePropertyChanged("UserBureauId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int UserId {
            get {
                return this.UserIdField;
            }
            set {
                if ((this.UserIdField.Equals(value) != true)) {
                    this.UserIdField = value;
                    this.RaisePropertyChanged("UserId");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetJourneyTypeForDepotResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerWC" +
        "F.DataContracts")]
    public class GetJourneyTypeForDepotResult : BaseResult {
        
        private int JourneyTypeField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int JourneyType {
            get {
                return this.JourneyTypeField;
            }
            set {
                if ((this.JourneyTypeField.Equals(value) != true)) {
                    this.JourneyTypeField = value;
                    this.RaisePropertyChanged("JourneyType");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="CheckConnectionResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerW" +
        "CF.DataContracts")]
    public class CheckConnectionResult : BaseResult {
        
        private string ResultField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Result {
            get {
                return this.ResultField;
            }
            set {
                if ((object.ReferenceEquals(this.ResultField, value) != true)) {
                    this.ResultField = value;
                    this.RaisePropertyChanged("Result");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetUnknownVehiclesResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerWC" +
        "F.DataContracts")]
    public class GetUnknownVehiclesResult : BaseResult {
        
        private string[] UnknownVehiclesField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string[] UnknownVehicles {
            get {
                return this.UnknownVehiclesField;
            }
            set {
                if ((object.ReferenceEquals(this.UnknownVehiclesField, value) != true)) {
                    this.UnknownVehiclesField = value;
                    this.RaisePropertyChanged("UnknownVehicles");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetLatestChartDateForDriverResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManage" +
        "rWCF.DataContracts")]
    public class GetLatestChartDateForDriverResult : BaseResult {
        
        private System.DateTime LatestChartDateField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime LatestChartDate {
            get {
                return this.LatestChartDateField;
            }
            set {
                if ((this.LatestChartDateField.Equals(value) != true)) {
                    this.LatestChartDateField = value;
                    this.RaisePropertyChanged("LatestChartDate");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetDriverAlertListResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManagerWC" +
        "F.DataContracts")]
    public class GetDriverAlertListResult : BaseResult {
        
        private DriverAlertInfo[] AlertDriversListField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public DriverAlertInfo[] AlertDriversList {
            get {
                return this.AlertDriversListField;
            }
            set {
                if ((object.ReferenceEquals(this.AlertDriversListField, value) != true)) {
                    this.AlertDriversListField = value;
                    this.RaisePropertyChanged("AlertDriversList");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetDriverDataResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManage" +
        "rWCF.DataContracts")]
    public class GetDriverDataResult : BaseResult {
        
        private DriverCardAnalysisInfo AnalysisInfoField;
        
        private string DriverHomeDepotJourneyTypeField;
        
        private System.DateTime DriverLatestChartDateField;
        
        private bool IsAgencyDriverField;
        
        private bool IsNewDriverField;
        
        private bool MandateSelectShiftsField;
        
        private string[] UnknownVehiclesField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public DriverCardAnalysisInfo AnalysisInfo {
            get {
                return this.AnalysisInfoField;
            }
            set {
                if ((object.ReferenceEquals(this.AnalysisInfoField, value) != true)) {
                    this.AnalysisInfoField = value;
                    this.RaisePropertyChanged("AnalysisInfo");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string DriverHomeDepotJourneyType {
            get {
                return this.DriverHomeDepotJourneyTypeField;
            }
            set {
                if ((object.ReferenceEquals(this.DriverHomeDepotJourneyTypeField, value) != true)) {
                    this.DriverHomeDepotJourneyTypeField = value;
                    this.RaisePropertyChanged("DriverHomeDepotJourneyType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime DriverLatestChartDate {
            get {
                return this.DriverLatestChartDateField;
            }
            set {
                if ((this.DriverLatestChartDateField.Equals(value) != true)) {
                    this.DriverLatestChartDateField = value;
                    this.RaisePropertyChanged("DriverLatestChartDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsAgencyDriver {
            get {
                return this.IsAgencyDriverField;
            }
            set {
                if ((this.IsAgencyDriverField.Equals(value) != true)) {
                    this.IsAgencyDriverField = value;
                    this.RaisePropertyChanged("IsAgencyDriver");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsNewDriver {
            get {
                return this.IsNewDriverField;
            }
            set {
                if ((this.IsNewDriverField.Equals(value) != true)) {
                    this.IsNewDriverField = value;
                    this.RaisePropertyChanged("IsNewDriver");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool MandateSelectShifts {
            get {
                return this.MandateSelectShiftsField;
            }
            set {
                if ((this.MandateSelectShiftsField.Equals(value) != true)) {
                    this.MandateSelectShiftsField = value;
                    this.RaisePropertyChanged("MandateSelectShifts");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string[] UnknownVehicles {
            get {
                return this.UnknownVehiclesField;
            }
            set {
                if ((object.ReferenceEquals(this.UnknownVehiclesField, value) != true)) {
                    this.UnknownVehiclesField = value;
                    this.RaisePropertyChanged("UnknownVehicles");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetIsNewDriverResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager" +
        "WCF.DataContracts")]
    public class GetIsNewDriverResult : BaseResult {
        
        private bool IsNewDriverField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsNewDriver {
            get {
                return this.IsNewDriverField;
            }
            set {
                if ((this.IsNewDriverField.Equals(value) != true)) {
                    this.IsNewDriverField = value;
                    this.RaisePropertyChanged("IsNewDriver");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AcknowledgeMessageResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManage" +
        "rWCF.DataContracts")]
    public class AcknowledgeMessageResult : BaseResult {
        
        private bool SucessfullField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool Sucessfull {
            get {
                return this.SucessfullField;
            }
            set {
                if ((this.SucessfullField.Equals(value) != true)) {
                    this.SucessfullField = value;
                    this.RaisePropertyChanged("Sucessfull");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetMessagesResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManage" +
        "rWCF.DataContracts")]
    public class GetMessagesResult : BaseResult {
        
        private MessageInfo[] MessagesField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public MessageInfo[] Messages {
            get {
                return this.MessagesField;
            }
            set {
                if ((object.ReferenceEquals(this.MessagesField, value) != true)) {
                    this.MessagesField = value;
                    this.RaisePropertyChanged("Messages");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="QueueUploadResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager" +
        "WCF.DataContracts")]
    public class QueueUploadResult : BaseResult {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="DriverAlertInfo", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager.B" +
        "usinessObjects")]
    public class DriverAlertInfo : Csla.ReadOnlyBase<DriverAlertInfo>, System.Runtime.Serialization.IExtensibleDataObject {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.TimeSpan AlertPeriodField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int AlertedByField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime AlertedDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private long CardHolderIdField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.TimeSpan AlertPeriod {
            get {
                return this.AlertPeriodField;
            }
            set {
                this.AlertPeriodField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int AlertedBy {
            get {
                return this.AlertedByField;
            }
            set {
                this.AlertedByField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime AlertedDate {
            get {
                return this.AlertedDateField;
            }
            set {
                this.AlertedDateField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public long CardHolderId {
            get {
                return this.CardHolderIdField;
            }
            set {
                this.CardHolderIdField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="DepotInfo", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager.B" +
        "usinessObjects.ReadOnly")]
    public class DepotInfo : Csla.ReadOnlyBase<DepotInfo>, System.Runtime.Serialization.IExtensibleDataObject {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<char> DefaultJourneyTypeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int DepotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DepotStartDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NameField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int OperatorIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string OperatorNameField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> OperatorStartDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private char StatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int Tm2000DepotIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private char TypeField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<char> DefaultJourneyType {
            get {
                return this.DefaultJourneyTypeField;
            }
            set {
                this.DefaultJourneyTypeField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                this.DepotIdField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> DepotStartDate {
            get {
                return this.DepotStartDateField;
            }
            set {
                this.DepotStartDateField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Name {
            get {
                return this.NameField;
            }
            set {
                this.NameField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int OperatorId {
            get {
                return this.OperatorIdField;
            }
            set {
                this.OperatorIdField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string OperatorName {
            get {
                return this.OperatorNameField;
            }
            set {
                this.OperatorNameField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> OperatorStartDate {
            get {
                return this.OperatorStartDateField;
            }
            set {
                this.OperatorStartDateField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public char Status {
            get {
                return this.StatusField;
            }
            set {
                this.StatusField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int Tm2000DepotId {
            get {
                return this.Tm2000DepotIdField;
            }
            set {
                this.Tm2000DepotIdField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public char Type {
            get {
                return this.TypeField;
            }
            set {
                this.TypeField = value;
            }
        }
    }
}
