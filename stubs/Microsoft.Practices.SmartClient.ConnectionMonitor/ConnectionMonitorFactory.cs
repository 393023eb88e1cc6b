// Stand-in for Microsoft.Practices.SmartClient.ConnectionMonitor: builds the monitor from the application's
// <connectionMonitor address="…" strategy="type, assembly" pollInterval="hh:mm:ss"/> section.
using System;
using System.Collections;
using System.Configuration;

namespace Microsoft.Practices.SmartClient.ConnectionMonitor
{
    public static class ConnectionMonitorFactory
    {
        public const string SectionName = "connectionMonitor";

        public static ConnectionMonitor CreateFromConfiguration()
        {
            IDictionary section = ConfigurationManager.GetSection(SectionName) as IDictionary;
            if (section == null)
            {
                throw new ConfigurationErrorsException("The configuration section '" + SectionName + "' is missing.");
            }
            Type strategyType = Type.GetType((string)section["strategy"], true);
            string interval = (string)section["pollInterval"];
            return new ConnectionMonitor(
                (INetworkStatusStrategy)Activator.CreateInstance(strategyType),
                (string)section["address"],
                string.IsNullOrEmpty(interval) ? TimeSpan.FromSeconds(10) : TimeSpan.Parse(interval));
        }
    }
}
