// Stand-in for ObveRix.Utilities.Hid: the HID devices of this machine are stand-in devices listening on
// loopback endpoints named in the environment variable DIGIDEVICE_HID_DEVICES ("host:port,host:port").
// A device greets each connection with one line "vid_xxxx&pid_xxxx<TAB>serial<TAB>manufacturer<TAB>product";
// after it, the connection carries the device's frames both ways.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;

namespace ObveRix.Utilities
{
    public static class Hid
    {
        public const string DevicesVariable = "DIGIDEVICE_HID_DEVICES";

        private static string[] Endpoints()
        {
            return (Environment.GetEnvironmentVariable(DevicesVariable) ?? "").Split(new[] { ',', ';', ' ' }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>The loopback endpoints that answer now.</summary>
        internal static IEnumerable<string> PresentEndpoints()
        {
            foreach (string endpoint in Endpoints())
            {
                using (TcpClient client = TryConnect(endpoint))
                    if (client != null)
                        yield return endpoint;
            }
        }

        /// <summary>Paths ("\\?\hid#vid_xxxx&amp;pid_xxxx#host:port", lower case) of the present devices with the ids given.</summary>
        public static IEnumerable<string> GetDevices(ushort vendorId, ushort[] productIds)
        {
            var paths = new List<string>();
            foreach (string endpoint in Endpoints())
            {
                string[] greeting = Greeting(endpoint);
                if (greeting != null && productIds.Any(pid => greeting[0] == string.Format("vid_{0:x4}&pid_{1:x4}", vendorId, pid)))
                    paths.Add(string.Format(@"\\?\hid#{0}#{1}", greeting[0], endpoint).ToLowerInvariant());
            }
            return paths;
        }

        public static string SerialNumberString(string path) { return GreetingField(path, 1); }
        public static string ManufacturerString(string path) { return GreetingField(path, 2); }
        public static string ProductString(string path) { return GreetingField(path, 3); }

        /// <summary>Opens the device: the stream carries the frames written to it and the device's replies.</summary>
        public static Stream Open(string path)
        {
            TcpClient client = TryConnect(Endpoint(path));
            if (client == null)
                throw new IOException("HID device not present: " + path);
            NetworkStream stream = client.GetStream();
            ReadLine(stream);
            return stream;
        }

        private static string Endpoint(string path)
        {
            return path.Substring(path.LastIndexOf('#') + 1);
        }

        private static string GreetingField(string path, int field)
        {
            string[] greeting = Greeting(Endpoint(path));
            return greeting != null && greeting.Length > field ? greeting[field] : "";
        }

        private static string[] Greeting(string endpoint)
        {
            using (TcpClient client = TryConnect(endpoint))
                return client == null ? null : ReadLine(client.GetStream()).Split('\t');
        }

        private static TcpClient TryConnect(string endpoint)
        {
            int colon = endpoint.LastIndexOf(':');
            var client = new TcpClient();
            try
            {
                if (!client.ConnectAsync(endpoint.Substring(0, colon), int.Parse(endpoint.Substring(colon + 1))).Wait(500))
                    throw new IOException();
                client.NoDelay = true;
                return client;
            }
            catch (Exception)
            {
                client.Close();
                return null;
            }
        }

        private static string ReadLine(Stream stream)
        {
            var line = new StringBuilder();
            int b;
            while ((b = stream.ReadByte()) > 0 && b != '\n')
                line.Append((char)b);
            return line.ToString();
        }
    }
}
