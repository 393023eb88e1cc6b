// Stand-in for Microsoft.Practices.SmartClient.ConnectionMonitor: polls one address through a strategy and
// raises Connections.ConnectionStatusChanged when the answer changes.
using System;
using System.Threading;

namespace Microsoft.Practices.SmartClient.ConnectionMonitor
{
    public class ConnectionMonitor
    {
        private readonly ConnectionCollection _connections = new ConnectionCollection();
        private readonly INetworkStatusStrategy _strategy;
        private readonly string _address;
        private readonly Timer _timer;
        private int _polling;
        private volatile bool _isConnected;

        public ConnectionMonitor(INetworkStatusStrategy strategy, string address, TimeSpan pollInterval)
        {
            _strategy = strategy;
            _address = address;
            _isConnected = _strategy.IsAlive(_address);
            _timer = new Timer(delegate { Poll(); }, null, pollInterval, pollInterval);
        }

        public ConnectionCollection Connections
        {
            get { return _connections; }
        }

        public bool IsConnected
        {
            get { return _isConnected; }
        }

        private void Poll()
        {
            // A slow probe is not overlapped by the next tick.
            if (Interlocked.Exchange(ref _polling, 1) == 1)
            {
                return;
            }
            try
            {
                bool isConnected = _strategy.IsAlive(_address);
                if (isConnected != _isConnected)
                {
                    _isConnected = isConnected;
                    _connections.OnConnectionStatusChanged();
                }
            }
            finally
            {
                _polling = 0;
            }
        }
    }
}
