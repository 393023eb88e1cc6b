/*
 * Forwards Enterprise Library trace output to a remote logging service. TraceData and the
 * TraceEvent overloads that carry a message end in WriteFullEntry, which calls LogFullEntry with
 * source, event id, severity and a built title. Other paths reach Write, which sends a bare string
 * through LogMessage. Each send creates, uses and closes its own client, so calls share no state.
 */
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.Logging.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Logging.TraceListeners;
using System;
using System.Diagnostics;

using System.Configuration;
using Valvatec.EnterpriseLibrary.TraceListeners.LoggingServiceReference;

namespace Valvatec.EnterpriseLibrary.TraceListeners
{

    /// <summary>
    /// Lets Enterprise Library build this listener from custom-listener configuration, which is
    /// also where Formatter is assigned.
    /// </summary>
    [ConfigurationElementType(typeof(CustomTraceListenerData))]
    public class WebServiceTraceListener : CustomTraceListener
    {
        public override void TraceData(TraceEventCache pEventCache, string pSource, TraceEventType pEventType, int pId, object pData)
        {
            try
            {
                string aMessage = string.Empty;

                // A LogEntry uses the configured formatter when there is one. Anything else, or a
                // LogEntry with no formatter, falls back to ToString. A null pData throws here and
                // is caught below, so nothing is sent.
                if (pData is LogEntry && Formatter != null)
                {
                    aMessage = Formatter.Format(pData as LogEntry);
                }
                else
                {
                    aMessage = pData.ToString();
                }
                WriteFullEntry(pEventCache, pSource, pEventType, pId, aMessage);
            }
            catch (Exception myEx)
            {
                Console.WriteLine(myEx.ToString());
            }
        }
        public override void TraceEvent(TraceEventCache pEventCache, string pSource, TraceEventType pEventType, int pId)
        {
            // With no message, only text such as "Event ID 5" (for id 5) goes out through the
            // plain LogMessage path, so the source and event type are dropped.
            WriteLine(string.Format("Event ID {0}", pId));
        }
        public override void TraceEvent(TraceEventCache pEventCache, string pSource, TraceEventType pEventType, int pId, string pMessage)
        {
            WriteFullEntry(pEventCache, pSource, pEventType, pId, pMessage);
        }
        public override void TraceEvent(TraceEventCache pEventCache, string pSource, TraceEventType pEventType, int pId, string pFormat, params object[] pArgs)
        {
            // The string is formatted before WriteFullEntry's try block, so a mismatched format
            // string throws to the caller.
            WriteFullEntry(pEventCache, pSource, pEventType, pId, string.Format(pFormat, pArgs));
        }
        public override void Write(string message)
        {
            try
            {
                LoggingServiceClient aWebService = new LoggingServiceClient();
                // These credentials come straight from appSettings, while WriteFullEntry reads the
                // generated Settings class, so the two paths can use different values. Either
                // value is expected as a user name and password joined by a semicolon.
                string aServiceCredentials = ConfigurationManager.AppSettings["wcfUsernameTokenInfo"];

                //Set credentials if exist
                if (!string.IsNullOrEmpty(aServiceCredentials))
                {
                    string[] aCredentials = aServiceCredentials.Split(';');

                    aWebService.ClientCredentials.UserName.UserName = aCredentials[0];
                    aWebService.ClientCredentials.UserName.Password = aCredentials[1];
                }

                //Write the message
                aWebService.LogMessage(message);

                aWebService.Close();
               
            }
            catch (Exception myEx)
            {
                Console.WriteLine(myEx.ToString());
            }
        }
        public override void WriteLine(string message)
        {
            Write(message);
        }
        /// <summary>
        /// Failures here are swallowed silently, unlike Write and TraceData, which print the
        /// exception to the console.
        /// </summary>
        private void WriteFullEntry(TraceEventCache pEventCache, string pSource, TraceEventType pEventType, int pId, string pMessage)
        {
            try
            {
                LoggingServiceClient aWebService = new LoggingServiceClient();
                string aServiceCredentials = Valvatec.EnterpriseLibrary.TraceListeners.Properties.Settings.Default.wcfUsernameTokenInfo;

                //Set credentials if exist
                if (!string.IsNullOrEmpty(aServiceCredentials))
                {
                    string[] aCredentials = aServiceCredentials.Split(';');

                    aWebService.ClientCredentials.UserName.UserName = aCredentials[0];
                    aWebService.ClientCredentials.UserName.Password = aCredentials[1];
                }
                // For source "App" and id 5, the title reads "App (5) -" followed by the event
                // time and " Message". Priority is fixed at 100 in the call below.
                string title = string.Format("{0} ({1}) -{2} Message", pSource, pId, pEventCache.DateTime.ToString());

                //Write the message
                aWebService.LogFullEntry(pMessage, pSource, 100, pId, pEventType, title);

                aWebService.Close();
            }
            catch (Exception)
            {
            }
        }
    }
}
