namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="BaseRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesRequest))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadRequest))]
    public partial class BaseRequest : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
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

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AuthenticateUserRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class AuthenticateUserRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private string PasswordField;
        
        private string UsernameField;
        
        private string VersionField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Password {
            get {
                return this.PasswordField;
            }
            set {
                if ((object.ReferenceEquals(this.PasswordField, value) != true)) {
                    this.PasswordField = value;
                    this.RaisePropertyChanged("Password");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Username {
            get {
                return this.UsernameField;
            }
            set {
                if ((object.ReferenceEquals(this.UsernameField, value) != true)) {
                    this.UsernameField = value;
                    this.RaisePropertyChanged("Username");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Version {
            get {
                return this.VersionField;
            }
            set {
                if ((object.ReferenceEquals(this.VersionField, value) != true)) {
                    this.VersionField = value;
                    this.RaisePropertyChanged("Version");
                }
            }
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetJourneyTypeForDepotRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetJourneyTypeForDepotRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int DepotIdField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                if ((this.DepotIdField.Equals(value) != true)) {
                    this.DepotIdField = value;
                    this.RaisePropertyChanged("DepotId");
                }
            }
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="CheckConnectionRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class CheckConnectionRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetUnknownVehiclesRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetUnknownVehiclesRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int DepotIdField;
        
        private string[] VehiclesInDownloadField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                if ((this.DepotIdField.Equals(value) != true)) {
                    this.DepotIdField = value;
                    this.RaisePropertyChanged("DepotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string[] VehiclesInDownload {
            get {
                return this.VehiclesInDownloadField;
            }
            set {
                if ((object.ReferenceEquals(this.VehiclesInDownloadField, value) != true)) {
                    this.VehiclesInDownloadField = value;
                    this.RaisePropertyChanged("VehiclesInDownload");
                }
            }
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetLatestChartDateForDriverRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetLatestChartDateForDriverRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int DepotIdField;

        private string OwnerIdentifierField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                if ((this.DepotIdField.Equals(value) != true)) {
                    this.DepotIdField = value;
                    this.RaisePropertyChanged("DepotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string OwnerIdentifier {
            get {
                return this.OwnerIdentifierField;
            }
            set {
                if ((object.ReferenceEquals(this.OwnerIdentifierField, value) != true)) {
                    this.OwnerIdentifierField = value;
                    this.RaisePropertyChanged("OwnerIdentifier");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetDriverAlertListRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetDriverAlertListRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int DepotIdField;



        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                if ((this.DepotIdField.Equals(value) != true)) {
                    this.DepotIdField = value;
                    this.RaisePropertyChanged("DepotId");
                }
            }
        }

    }


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetDriverDataRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetDriverDataRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int BureauIdField;

        private string CultureCodeField;

        private int DownloadDepotIdField;

        private byte[] DriverCardMasterFileContentsField;

        private bool IsAnalysisRequiredField;
        
        private bool IsSelectShiftsRequiredField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int BureauId {
            get {
                return this.BureauIdField;
            }
            set {
                if ((this.BureauIdField.Equals(value) != true)) {
                    this.BureauIdField = value;
                    this.RaisePropertyChanged("BureauId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string CultureCode {
            get {
                return this.CultureCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.CultureCodeField, value) != true)) {
                    this.CultureCodeField = value;
                    this.RaisePropertyChanged("CultureCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DownloadDepotId {
            get {
                return this.DownloadDepotIdField;
            }
            set {
                if ((this.DownloadDepotIdField.Equals(value) != true)) {
                    this.DownloadDepotIdField = value;
                    this.RaisePropertyChanged("DownloadDepotId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public byte[] DriverCardMasterFileContents {
            get {
                return this.DriverCardMasterFileContentsField;
            }
            set {
                if ((object.ReferenceEquals(this.DriverCardMasterFileContentsField, value) != true)) {
                    this.DriverCardMasterFileContentsField = value;
                    this.RaisePropertyChanged("DriverCardMasterFileContents");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsAnalysisRequired {
            get {
                return this.IsAnalysisRequiredField;
            }
            set {
                if ((this.IsAnalysisRequiredField.Equals(value) != true)) {
                    this.IsAnalysisRequiredField = value;
                    this.RaisePropertyChanged("IsAnalysisRequired");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsSelectShiftsRequired {
            get {
                return this.IsSelectShiftsRequiredField;
            }
            set {
                if ((this.IsSelectShiftsRequiredField.Equals(value) != true)) {
                    this.IsSelectShiftsRequiredField = value;
                    this.RaisePropertyChanged("IsSelectShiftsRequired");
                }
            }
        }

    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetIsNewDriverRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetIsNewDriverRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int DownloadDepotIdField;
        
        private int IssuingMemberStateIdField;
        
        private string OwnerIdentifierField;

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DownloadDepotId {
            get {
                return this.DownloadDepotIdField;
            }
            set {
                if ((this.DownloadDepotIdField.Equals(value) != true)) {
                    this.DownloadDepotIdField = value;
                    this.RaisePropertyChanged("DownloadDepotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int IssuingMemberStateId {
            get {
                return this.IssuingMemberStateIdField;
            }
            set {
                if ((this.IssuingMemberStateIdField.Equals(value) != true)) {
                    this.IssuingMemberStateIdField = value;
                    this.RaisePropertyChanged("IssuingMemberStateId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string OwnerIdentifier {
            get {
                return this.OwnerIdentifierField;
            }
            set {
                if ((object.ReferenceEquals(this.OwnerIdentifierField, value) != true)) {
                    this.OwnerIdentifierField = value;
                    this.RaisePropertyChanged("OwnerIdentifier");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AcknowledgeMessageRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class AcknowledgeMessageRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private long UserMessageIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public long UserMessageId {
            get {
                return this.UserMessageIdField;
            }
            set {
                if ((this.UserMessageIdField.Equals(value) != true)) {
                    this.UserMessageIdField = value;
                    this.RaisePropertyChanged("UserMessageId");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetMessagesRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class GetMessagesRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private int UserIdField;
        
        private string VersionField;
        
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
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Version {
            get {
                return this.VersionField;
            }
            set {
                if ((object.ReferenceEquals(this.VersionField, value) != true)) {
                    this.VersionField = value;
                    this.RaisePropertyChanged("Version");
                }
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="QueueUploadRequest", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    public partial class QueueUploadRequest : Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.BaseRequest {
        
        private System.DateTime ClientDownloadTimestampUtcField;
        
        private int DepotIdField;
        
        private byte[] DigitalFileContentsField;
        
        private bool IsAgencyDriverField;
        
        private bool IsSelectedTachoRecordInfosField;
        
        private string OriginalFilenameField;
        
        private int SourceDeviceTypeField;
        
        private Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.TachoRecordInfo[] TachoRecordInfosField;
        
        private int UserIdField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime ClientDownloadTimestampUtc {
            get {
                return this.ClientDownloadTimestampUtcField;
            }
            set {
                if ((this.ClientDownloadTimestampUtcField.Equals(value) != true)) {
                    this.ClientDownloadTimestampUtcField = value;
                    this.RaisePropertyChanged("ClientDownloadTimestampUtc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int DepotId {
            get {
                return this.DepotIdField;
            }
            set {
                if ((this.DepotIdField.Equals(value) != true)) {
                    this.DepotIdField = value;
                    this.RaisePropertyChanged("DepotId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public byte[] DigitalFileContents {
            get {
                return this.DigitalFileContentsField;
            }
            set {
                if ((object.ReferenceEquals(this.DigitalFileContentsField, value) != true)) {
                    this.DigitalFileContentsField = value;
                    this.RaisePropertyChanged("DigitalFileContents");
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
        public bool IsSelectedTachoRecordInfos {
            get {
                return this.IsSelectedTachoRecordInfosField;
            }
            set {
                if ((this.IsSelectedTachoRecordInfosField.Equals(value) != true)) {
                    this.IsSelectedTachoRecordInfosField = value;
                    this.RaisePropertyChanged("IsSelectedTachoRecordInfos");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string OriginalFilename {
            get {
                return this.OriginalFilenameField;
            }
            set {
                if ((object.ReferenceEquals(this.OriginalFilenameField, value) != true)) {
                    this.OriginalFilenameField = value;
                    this.RaisePropertyChanged("OriginalFilename");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int SourceDeviceType {
            get {
                return this.SourceDeviceTypeField;
            }
            set {
                if ((this.SourceDeviceTypeField.Equals(value) != true)) {
                    this.SourceDeviceTypeField = value;
                    this.RaisePropertyChanged("SourceDeviceType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.TachoRecordInfo[] TachoRecordInfos {
            get {
                return this.TachoRecordInfosField;
            }
            set {
                if ((object.ReferenceEquals(this.TachoRecordInfosField, value) != true)) {
                    this.TachoRecordInfosField = value;
                    this.RaisePropertyChanged("TachoRecordInfos");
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

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="TachoRecordInfo", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "er.BusinessObjects.ReadOnly")]
    [System.SerializableAttribute()]
    public partial class TachoRecordInfo : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private System.DateTime _finishTimeUtcField;
        
        private int _journeyTypeField;
        
        private System.DateTime _startTimeUtcField;
        
        private string _vehicleRegField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime _finishTimeUtc {
            get {
                return this._finishTimeUtcField;
            }
            set {
                if ((this._finishTimeUtcField.Equals(value) != true)) {
                    this._finishTimeUtcField = value;
                    this.RaisePropertyChanged("_finishTimeUtc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public int _journeyType {
            get {
                return this._journeyTypeField;
            }
            set {
                if ((this._journeyTypeField.Equals(value) != true)) {
                    this._journeyTypeField = value;
                    this.RaisePropertyChanged("_journeyType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime _startTimeUtc {
            get {
                return this._startTimeUtcField;
            }
            set {
                if ((this._startTimeUtcField.Equals(value) != true)) {
                    this._startTimeUtcField = value;
                    this.RaisePropertyChanged("_startTimeUtc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string _vehicleReg {
            get {
                return this._vehicleRegField;
            }
            set {
                if ((object.ReferenceEquals(this._vehicleRegField, value) != true)) {
                    this._vehicleRegField = value;
                    this.RaisePropertyChanged("_vehicleReg");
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

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="BaseResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManag" +
        "erWCF.DataContracts")]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AuthenticateUserResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetJourneyTypeForDepotResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.CheckConnectionResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetUnknownVehiclesResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetLatestChartDateForDriverResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverAlertListResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetDriverDataResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetIsNewDriverResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.AcknowledgeMessageResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.GetMessagesResult))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.QueueUploadResult))]
    public partial class BaseResult : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.ErrorInfo ErrorInformationField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.ErrorInfo ErrorInformation {
            get {
                return this.ErrorInformationField;
            }
            set {
                if ((object.ReferenceEquals(this.ErrorInformationField, value) != true)) {
                    this.ErrorInformationField = value;
                    this.RaisePropertyChanged("ErrorInformation");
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

}
