// Stand-in for the remote services: hosts each registered WCF contract at http://127.0.0.1:<port>/<path>
// (basicHttpBinding, security None, large quotas) and answers plain HTTP handlers at their paths.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.ServiceModel;

namespace UploadServiceStandIn
{
    internal sealed class StandInHost
    {
        private readonly List<ServiceHost> _hosts = new List<ServiceHost>();
        private readonly Dictionary<string, Action<HttpListenerContext>> _handlers = new Dictionary<string, Action<HttpListenerContext>>();
        private readonly HttpListener _listener = new HttpListener();

        public StandInHost(int port, string recordsFolder)
        {
            BaseAddress = "http://127.0.0.1:" + port + "/";
            RecordsFolder = recordsFolder;
            Directory.CreateDirectory(recordsFolder);
        }

        public string BaseAddress { get; private set; }

        /// <summary>Where the services record what they receive.</summary>
        public static string RecordsFolder { get; private set; }

        public void Host<TService, TContract>(string path)
        {
            BasicHttpBinding binding = new BasicHttpBinding(BasicHttpSecurityMode.None);
            binding.MaxReceivedMessageSize = 32 * 1024 * 1024;
            binding.MaxBufferSize = 32 * 1024 * 1024;
            binding.ReaderQuotas.MaxArrayLength = 32 * 1024 * 1024;
            binding.ReaderQuotas.MaxStringContentLength = 32 * 1024 * 1024;
            binding.SendTimeout = TimeSpan.FromMinutes(2);
            binding.HostNameComparisonMode = HostNameComparisonMode.Exact;
            ServiceHost host = new ServiceHost(typeof(TService), new Uri(BaseAddress + path));
            host.AddServiceEndpoint(typeof(TContract), binding, string.Empty);
            _hosts.Add(host);
        }

        public void Handle(string path, Action<HttpListenerContext> handler)
        {
            _listener.Prefixes.Add(BaseAddress + path + "/");
            _handlers.Add("/" + path, handler);
        }

        public void Start()
        {
            foreach (ServiceHost host in _hosts)
            {
                host.Open();
            }
            _listener.Start();
            _listener.BeginGetContext(OnRequest, null);
        }

        private void OnRequest(IAsyncResult result)
        {
            HttpListenerContext context = _listener.EndGetContext(result);
            _listener.BeginGetContext(OnRequest, null);
            Action<HttpListenerContext> handler;
            if (_handlers.TryGetValue(context.Request.Url.AbsolutePath.TrimEnd('/'), out handler))
            {
                handler(context);
            }
            else
            {
                context.Response.StatusCode = 404;
            }
            context.Response.Close();
        }
    }
}
