namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
  [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
  [System.Runtime.Serialization.DataContractAttribute(Name = "ContentType", Namespace = "http://schemas.datacontract.org/2004/07/Valvatec.SmartMessage.Interface")]
  public enum ContentType {

    [System.Runtime.Serialization.EnumMemberAttribute()]
    URL = 0,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    HTML = 1,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Text = 2,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Image = 3,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    XML = 4,

    [System.Runtime.Serialization.EnumMemberAttribute()]
    Binary = 5,
  }
}
