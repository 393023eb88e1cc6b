// Stand-in for Enterprise Library Logging: one message to log, with the categories that choose its listeners.
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Microsoft.Practices.EnterpriseLibrary.Logging
{
    public class LogEntry
    {
        public LogEntry()
        {
            Categories = new List<string>();
            Severity = TraceEventType.Information;
            TimeStamp = DateTime.UtcNow;
            Title = string.Empty;
            Message = string.Empty;
        }

        public string Message { get; set; }
        public string Title { get; set; }
        public ICollection<string> Categories { get; set; }
        public int Priority { get; set; }
        public int EventId { get; set; }
        public TraceEventType Severity { get; set; }
        public DateTime TimeStamp { get; set; }

        /// <summary>
        /// This returns only Message, where Enterprise Library's LogEntry.ToString formats the
        /// whole entry.
        /// </summary>
        public override string ToString()
        {
            return Message;
        }
    }
}
