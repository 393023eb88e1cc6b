namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
  [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
  [System.Runtime.Serialization.DataContractAttribute(Name = "MessageCategory", Namespace = "http://schemas.datacontract.org/2004/07/Valvatec.SmartMessage.Interface")]
  public enum MessageCategory {

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Alert = 0,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Update = 1,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Information = 2,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Marketing = 3,
  }
}
