// Stand-in for Microsoft.Practices.SmartClient.ConnectionMonitor: the monitored connections, which raise the status change.
using System;

namespace Microsoft.Practices.SmartClient.ConnectionMonitor
{
    public class ConnectionCollection
    {
        public event EventHandler<ConnectionEventArgs> ConnectionStatusChanged;

        internal void OnConnectionStatusChanged()
        {
            EventHandler<ConnectionEventArgs> handler = ConnectionStatusChanged;
            if (handler != null)
            {
                handler(this, new ConnectionEventArgs());
            }
        }
    }
}
