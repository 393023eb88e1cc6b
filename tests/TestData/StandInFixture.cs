// Test helper: runs the upload-service stand-in (stubs/UploadServiceStandIn, referenced by the test project so that
// UploadServiceStandIn.exe sits beside the tests) with `mono` on a free loopback port, and points the test assembly's
// config (every http://127.0.0.1:<port> in it) at that port. Stop/Start take it off line and back on the same port.
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;

namespace TestData
{
    public sealed class StandInFixture : IDisposable
    {
        private Process _process;

        public StandInFixture()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            RecordsFolder = Path.Combine(Path.GetTempPath(), "standin-" + Port);
            Directory.CreateDirectory(RecordsFolder);

            string configFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
            string config = Regex.Replace(File.ReadAllText(configFile), @"http://127\.0\.0\.1:\d+", BaseUrl.TrimEnd('/'));
            // The upload queue database gets a file of its own, so that no other test run dispatches its requests.
            File.WriteAllText(configFile, Regex.Replace(config, @"Data Source=[^;]*", "Data Source=" + Path.Combine(RecordsFolder, "queue.db")));
            ReloadConfiguration();
            Start();
        }

        /// <summary>Makes ConfigurationManager read the config file again, as a new process would.</summary>
        public static void ReloadConfiguration()
        {
            // Mono's ConfigurationManager.RefreshSection reloads nothing; dropping its cached Configuration does.
            object configSystem = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            configSystem.GetType().GetField("cfg", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(configSystem, null);
        }

        public int Port { get; private set; }

        public string RecordsFolder { get; private set; }

        public string BaseUrl
        {
            get { return "http://127.0.0.1:" + Port + "/"; }
        }

        public string PingUrl
        {
            get { return BaseUrl + "ping"; }
        }

        public void Start()
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UploadServiceStandIn.exe");
            _process = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\"", exe, Port, RecordsFolder)) { UseShellExecute = false, RedirectStandardOutput = true });
            // The stand-in writes its first line once every service is open. Under Mono a request
            // made while it is still opening can hang, and later requests to it with it.
            if (_process.StandardOutput.ReadLine() == null || !Answers(PingUrl))
            {
                Stop();
                throw new InvalidOperationException("The stand-in did not answer on " + PingUrl);
            }
        }

        public void Stop()
        {
            if (_process != null && !_process.HasExited)
            {
                _process.Kill();
                _process.WaitForExit();
            }
        }

        public void Dispose()
        {
            Stop();
        }

        public static bool Answers(string url)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Timeout = 10000;
            try
            {
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                {
                    return response.StatusCode == HttpStatusCode.OK;
                }
            }
            catch (WebException)
            {
                // Under Mono a timed-out request keeps its connection until it is aborted, and two
                // such connections block every later request to the host.
                request.Abort();
                return false;
            }
        }
    }
}
