namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="GetAnalysisDataForDebugResult", Namespace="http://schemas.datacontract.org/2004/07/Valvatec.SmartanalysisD.DigitalSmartManage" +
        "rWCF.DataContracts")]
    public class GetAnalysisDataForDebugResult : BaseResult {
    }
}
