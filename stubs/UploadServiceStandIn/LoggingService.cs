// Stand-in for the remote logging service (the trace listener's ILoggingService): records each entry it receives as one
// file log-<time>-<n>.txt in the records folder: the operation and fields on the first lines, then the message.
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Valvatec.EnterpriseLibrary.TraceListeners.LoggingServiceReference;

namespace UploadServiceStandIn
{
    internal sealed class LoggingService : ILoggingService
    {
        private static int _count;

        public void LogFullEntry(string pMessage, string pCategory, int pPriority, int pEventId, TraceEventType pSeverity, string pTitle)
        {
            Record(string.Format("LogFullEntry\nCategory: {0}\nPriority: {1}\nEventId: {2}\nSeverity: {3}\nTitle: {4}\n\n{5}", pCategory, pPriority, pEventId, pSeverity, pTitle, pMessage));
        }

        public void LogMessage(string pLogEntry)
        {
            Record("LogMessage\n\n" + pLogEntry);
        }

        private static void Record(string text)
        {
            string name = string.Format("log-{0:yyyyMMddHHmmssfff}-{1}.txt", DateTime.UtcNow, Interlocked.Increment(ref _count));
            File.WriteAllText(Path.Combine(StandInHost.RecordsFolder, name), text);
        }
    }
}
