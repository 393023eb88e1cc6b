// Stand-in for Enterprise Library Exception Handling: applies the named policy of the <exceptionHandling> section.
// The entry for the exception's type (or its nearest base type) logs it through each of its handlers'
// logCategory, then its postHandlingAction says whether the caller should rethrow (NotifyRethrow) or not (None).
using System;
using System.Configuration;
using System.Diagnostics;
using System.Xml;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    public static class ExceptionPolicy
    {
        public const string SectionName = "exceptionHandling";

        public static bool HandleException(Exception exceptionToHandle, string policyName)
        {
            XmlNode policy = XmlSectionHandler.Load(SectionName).SelectSingleNode("exceptionPolicies/add[@name='" + policyName + "']");
            if (policy == null)
            {
                throw new ConfigurationErrorsException("The exception policy '" + policyName + "' is not configured.");
            }
            XmlNode entry = null;
            for (Type type = exceptionToHandle.GetType(); type != null && entry == null; type = type.BaseType)
            {
                foreach (XmlNode candidate in policy.SelectNodes("exceptionTypes/add"))
                {
                    if (Type.GetType(candidate.Attributes["type"].Value, true) == type)
                    {
                        entry = candidate;
                    }
                }
            }
            if (entry == null)
            {
                return true;
            }
            // Every handler is treated as a logging handler, whatever its type attribute names,
            // and a ThrowNewException action just returns false, where Enterprise Library builds
            // each configured handler type and throws the new exception itself.
            foreach (XmlNode handler in entry.SelectNodes("exceptionHandlers/add"))
            {
                LogEntry log = new LogEntry();
                log.Message = exceptionToHandle.ToString();
                log.Title = XmlSectionHandler.Attribute(handler, "title", string.Empty);
                log.Categories.Add(XmlSectionHandler.Attribute(handler, "logCategory", string.Empty));
                log.EventId = int.Parse(XmlSectionHandler.Attribute(handler, "eventId", "0"));
                log.Priority = int.Parse(XmlSectionHandler.Attribute(handler, "priority", "0"));
                log.Severity = (TraceEventType)Enum.Parse(typeof(TraceEventType), XmlSectionHandler.Attribute(handler, "severity", "Error"));
                Logger.Write(log);
            }
            return XmlSectionHandler.Attribute(entry, "postHandlingAction", "NotifyRethrow") == "NotifyRethrow";
        }
    }
}
