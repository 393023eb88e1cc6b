/*
 * A WCF client for the logging service in which each method passes its arguments unchanged to the
 * same operation on the channel that ClientBase opens.
 */
namespace Valvatec.EnterpriseLibrary.TraceListeners.LoggingServiceReference {
    using System;
    
    
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class LoggingServiceClient : global::System.ServiceModel.ClientBase<ILoggingService>, ILoggingService {
        
        /// <summary>
        /// With no arguments, ClientBase takes the endpoint for ILoggingService from the
        /// application configuration.
        /// </summary>
        public LoggingServiceClient() {
        }
        
        public void LogFullEntry(string pMessage, string pCategory, int pPriority, int pEventId, System.Diagnostics.TraceEventType pSeverity, string pTitle) {
            base.Channel.LogFullEntry(pMessage, pCategory, pPriority, pEventId, pSeverity, pTitle);
        }
        
        public void LogMessage(string pLogEntry) {
            base.Channel.LogMessage(pLogEntry);
        }
    }
}
