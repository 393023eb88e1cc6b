// Stand-in for Enterprise Library Logging: writes an entry to the listeners that the <loggingConfiguration>
// section names for its categories (or for its defaultCategory when the entry has none).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Logging.Formatters;
using Microsoft.Practices.EnterpriseLibrary.Logging.TraceListeners;

namespace Microsoft.Practices.EnterpriseLibrary.Logging
{
    public static class Logger
    {
        public const string SectionName = "loggingConfiguration";

        private static readonly object _lock = new object();
        private static readonly Dictionary<string, TraceListener> _listeners = new Dictionary<string, TraceListener>();

        public static void Write(LogEntry log)
        {
            lock (_lock)
            {
                XmlNode section = XmlSectionHandler.Load(SectionName);
                IEnumerable<string> categories = log.Categories.Count > 0
                    ? log.Categories
                    : new[] { XmlSectionHandler.Attribute(section, "defaultCategory", string.Empty) };
                foreach (string category in categories)
                {
                    // Category sources' switchValue and the special sources (allEvents,
                    // notProcessed, errors) are not applied, unlike Enterprise Library, which
                    // filters by severity and sends unmatched or failing entries to them.
                    foreach (XmlNode reference in section.SelectNodes("categorySources/add[@name='" + category + "']/listeners/add"))
                    {
                        TraceListener listener = GetListener(section, reference.Attributes["name"].Value);
                        listener.TraceData(new TraceEventCache(), category, log.Severity, log.EventId, log);
                        listener.Flush();
                    }
                }
            }
        }

        private static TraceListener GetListener(XmlNode section, string name)
        {
            TraceListener listener;
            if (!_listeners.TryGetValue(name, out listener))
            {
                XmlNode data = section.SelectSingleNode("listeners/add[@name='" + name + "']");
                listener = (TraceListener)Activator.CreateInstance(Type.GetType(data.Attributes["type"].Value, true));
                listener.Name = name;
                string formatterName = XmlSectionHandler.Attribute(data, "formatter", null);
                CustomTraceListener custom = listener as CustomTraceListener;
                if (custom != null && formatterName != null)
                {
                    XmlNode formatter = section.SelectSingleNode("formatters/add[@name='" + formatterName + "']");
                    // Every formatter becomes a TextFormatter built from its template, whatever
                    // its type attribute says.
                    custom.Formatter = new TextFormatter(formatter.Attributes["template"].Value);
                }
                _listeners.Add(name, listener);
            }
            return listener;
        }
    }
}
