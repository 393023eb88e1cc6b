// Stand-in for Microsoft.Practices.SmartClient.ConnectionMonitor: the data of a connection status change.
using System;

namespace Microsoft.Practices.SmartClient.ConnectionMonitor
{
    public class ConnectionEventArgs : EventArgs
    {
    }
}
