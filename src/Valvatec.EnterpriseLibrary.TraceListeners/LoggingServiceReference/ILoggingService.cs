/*
 * Declares the WCF contract that the trace listener calls. LogFullEntry sends a structured entry
 * with category, priority, event id, severity and title. LogMessage sends one preformatted string.
 */
namespace Valvatec.EnterpriseLibrary.TraceListeners.LoggingServiceReference {
    using System;
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.ServiceContractAttribute(ConfigurationName="LoggingServiceReference.ILoggingService")]
    public interface ILoggingService {
        
        /// <summary>
        /// Both operations return void but declare a ReplyAction, so they are request-reply rather
        /// than one-way: the caller waits for the service's response.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILoggingService/LogFullEntry", ReplyAction="http://tempuri.org/ILoggingService/LogFullEntryResponse")]
        void LogFullEntry(string pMessage, string pCategory, int pPriority, int pEventId, System.Diagnostics.TraceEventType pSeverity, string pTitle);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILoggingService/LogMessage", ReplyAction="http://tempuri.org/ILoggingService/LogMessageResponse")]
        void LogMessage(string pLogEntry);
    }
}
