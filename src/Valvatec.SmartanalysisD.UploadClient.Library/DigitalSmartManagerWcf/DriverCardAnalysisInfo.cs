namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="DriverCardAnalysisInfo", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager.BusinessObjects.ReadOnly")]
    public class DriverCardAnalysisInfo : object, System.Runtime.Serialization.IExtensibleDataObject {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime AnalysisFromDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AnalysisMessage[] AnalysisMessagesField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int DrivingIncreasedThisWeekCountField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int MinRestRequiredMinsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime NextRestRequiredField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int ReducedDailyRestCountField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int RemainingDailyDriveMinsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int RemainingWeeklyDriveTimeMinsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int RemainingWeeklyWorkingTimeMinsField;
        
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
        public System.DateTime AnalysisFromDate {
            get {
                return this.AnalysisFromDateField;
            }
            set {
                this.AnalysisFromDateField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AnalysisMessage[] AnalysisMessages {
            get {
                return this.AnalysisMessagesField;
            }
            set {
                this.AnalysisMessagesField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int DrivingIncreasedThisWeekCount {
            get {
                return this.DrivingIncreasedThisWeekCountField;
            }
            set {
                this.DrivingIncreasedThisWeekCountField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int MinRestRequiredMins {
            get {
                return this.MinRestRequiredMinsField;
            }
            set {
                this.MinRestRequiredMinsField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime NextRestRequired {
            get {
                return this.NextRestRequiredField;
            }
            set {
                this.NextRestRequiredField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int ReducedDailyRestCount {
            get {
                return this.ReducedDailyRestCountField;
            }
            set {
                this.ReducedDailyRestCountField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int RemainingDailyDriveMins {
            get {
                return this.RemainingDailyDriveMinsField;
            }
            set {
                this.RemainingDailyDriveMinsField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int RemainingWeeklyDriveTimeMins {
            get {
                return this.RemainingWeeklyDriveTimeMinsField;
            }
            set {
                this.RemainingWeeklyDriveTimeMinsField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int RemainingWeeklyWorkingTimeMins {
            get {
                return this.RemainingWeeklyWorkingTimeMinsField;
            }
            set {
                this.RemainingWeeklyWorkingTimeMinsField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AnalysisMessage", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManager.BusinessObjects.ReadOnly")]
    public class AnalysisMessage : object, System.Runtime.Serialization.IExtensibleDataObject {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string FullTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> MessageDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> MessageDateTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int WorkingPeriodMessageTypeIdField;
        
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
        public string FullText {
            get {
                return this.FullTextField;
            }
            set {
                this.FullTextField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> MessageDate {
            get {
                return this.MessageDateField;
            }
            set {
                this.MessageDateField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> MessageDateTime {
            get {
                return this.MessageDateTimeField;
            }
            set {
                this.MessageDateTimeField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int WorkingPeriodMessageTypeId {
            get {
                return this.WorkingPeriodMessageTypeIdField;
            }
            set {
                this.WorkingPeriodMessageTypeIdField = value;
            }
        }
    }
}
