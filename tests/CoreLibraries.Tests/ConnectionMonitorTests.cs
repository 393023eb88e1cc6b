using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Microsoft.Practices.SmartClient.ConnectionMonitor;
using TestData;
using Valvatec.SmartClient.ConnectionMonitor;
using Xunit;

namespace CoreLibraries.Tests
{
    /// <summary>
    /// Tests in the "StandIn" collection share one StandInFixture and run one after another, so
    /// stopping it here cannot disturb another test.
    /// </summary>
    [Collection("StandIn")]
    public class ConnectionMonitorTests
    {
        private readonly StandInFixture _standIn;

        public ConnectionMonitorTests(StandInFixture standIn)
        {
            _standIn = standIn;
        }

        [Fact]
        public void PingIsAliveOnlyWhileSomethingAnswers()
        {
            // Binding to port 0 lets the OS choose a free port, and the listener is stopped at
            // once, so nothing should be listening there when it is pinged.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int closedPort = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            var strategy = new HttpPingStatusStrategyWithProxy();

            Assert.True(strategy.IsAlive(_standIn.PingUrl));
            // A host without a scheme is an http address.
            Assert.True(strategy.IsAlive(_standIn.PingUrl.Replace("http://", "")));
            Assert.False(strategy.IsAlive("http://127.0.0.1:" + closedPort + "/ping"));
        }

        [Fact]
        public void MonitorFromConfigReportsTheStandInGoingOfflineAndBack()
        {
            ConnectionMonitor monitor = ConnectionMonitorFactory.CreateFromConfiguration();
            var changed = new AutoResetEvent(false);
            monitor.Connections.ConnectionStatusChanged += delegate { changed.Set(); };
            Assert.True(monitor.IsConnected);

            // The finally block restarts the fixture even if an assertion fails, so later tests in
            // the collection find it running.
            _standIn.Stop();
            try
            {
                Assert.True(changed.WaitOne(TimeSpan.FromSeconds(30)));
                Assert.False(monitor.IsConnected);
            }
            finally
            {
                _standIn.Start();
            }
            // The same AutoResetEvent is reused for the reconnect; it reset itself when the first
            // wait returned.
            Assert.True(changed.WaitOne(TimeSpan.FromSeconds(30)));
            Assert.True(monitor.IsConnected);
        }
    }
}
