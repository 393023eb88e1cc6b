// Stand-in for MQTTnet 4.x: the client members the code calls, speaking MQTT 3.1.1 over TCP (TLS when
// asked): connect with credentials, subscribe, publish and receive at QoS 0, disconnect.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Security;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using MQTTnet.Client;

namespace MQTTnet
{
    /// <summary>
    /// Sends and receives only at QoS 0 and never reads any CancellationToken it is given, where
    /// MQTTnet also handles QoS 1 and 2 and cancels pending calls through the token.
    /// </summary>
    public class MqttApplicationMessage
    {
        public string Topic { get; set; }
        public ArraySegment<byte> PayloadSegment { get; set; }
    }

    public class MqttApplicationMessageBuilder
    {
        private readonly MqttApplicationMessage message = new MqttApplicationMessage { PayloadSegment = new ArraySegment<byte>(new byte[0]) };

        public MqttApplicationMessageBuilder WithTopic(string topic) { message.Topic = topic; return this; }
        public MqttApplicationMessageBuilder WithPayloadSegment(ArraySegment<byte> payload) { message.PayloadSegment = payload; return this; }
        public MqttApplicationMessage Build() { return message; }
    }

    public class MqttFactory
    {
        public IMqttClient CreateMqttClient() { return new MqttClient(); }
        public MqttClientSubscribeOptionsBuilder CreateSubscribeOptionsBuilder() { return new MqttClientSubscribeOptionsBuilder(); }
    }
}

namespace MQTTnet.Protocol
{
    public enum MqttQualityOfServiceLevel
    {
        AtMostOnce = 0
    }
}

namespace MQTTnet.Client
{
    public class MqttClientOptions
    {
        public string Server { get; set; }
        public int? Port { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool UseTls { get; set; }
        public string ClientId { get; set; } = Guid.NewGuid().ToString("N");
    }

    public class MqttClientTlsOptionsBuilder
    {
        internal bool useTls;

        public MqttClientTlsOptionsBuilder UseTls(bool useTls = true) { this.useTls = useTls; return this; }
    }

    public class MqttClientOptionsBuilder
    {
        private readonly MqttClientOptions options = new MqttClientOptions();

        public MqttClientOptionsBuilder WithTcpServer(string server, int? port = null) { options.Server = server; options.Port = port; return this; }
        public MqttClientOptionsBuilder WithCredentials(string userName, string password) { options.UserName = userName; options.Password = password; return this; }

        public MqttClientOptionsBuilder WithTlsOptions(Action<MqttClientTlsOptionsBuilder> configure)
        {
            var tls = new MqttClientTlsOptionsBuilder();
            configure(tls);
            options.UseTls = tls.useTls;
            return this;
        }

        public MqttClientOptions Build() { return options; }
    }

    public class MqttTopicFilterBuilder
    {
        internal string topic;

        public MqttTopicFilterBuilder WithTopic(string topic) { this.topic = topic; return this; }
    }

    public class MqttClientSubscribeOptions
    {
        public List<string> Topics { get; } = new List<string>();
    }

    public class MqttClientSubscribeOptionsBuilder
    {
        private readonly MqttClientSubscribeOptions options = new MqttClientSubscribeOptions();

        public MqttClientSubscribeOptionsBuilder WithTopicFilter(Action<MqttTopicFilterBuilder> configure)
        {
            var filter = new MqttTopicFilterBuilder();
            configure(filter);
            options.Topics.Add(filter.topic);
            return this;
        }

        public MqttClientSubscribeOptions Build() { return options; }
    }

    public enum MqttClientDisconnectOptionsReason
    {
        NormalDisconnection = 0
    }

    public class MqttClientDisconnectOptions
    {
        public MqttClientDisconnectOptionsReason Reason { get; set; }
    }

    public class MqttClientDisconnectOptionsBuilder
    {
        private readonly MqttClientDisconnectOptions options = new MqttClientDisconnectOptions();

        public MqttClientDisconnectOptionsBuilder WithReason(MqttClientDisconnectOptionsReason reason) { options.Reason = reason; return this; }
        public MqttClientDisconnectOptions Build() { return options; }
    }

    public class MqttClientConnectResult
    {
        /// <summary>
        /// This is an int here, where MQTTnet types ResultCode as the MqttClientConnectResultCode
        /// enum.
        /// </summary>
        public int ResultCode { get; internal set; }
    }

    /// <summary>
    /// This holds no per-topic results, where MQTTnet fills Items with the result code the broker
    /// granted for each filter.
    /// </summary>
    public class MqttClientSubscribeResult
    {
    }

    public class MqttClientPublishResult
    {
    }

    public class MqttApplicationMessageReceivedEventArgs : EventArgs
    {
        public MqttApplicationMessageReceivedEventArgs(MqttApplicationMessage applicationMessage) { ApplicationMessage = applicationMessage; }

        public MqttApplicationMessage ApplicationMessage { get; }
    }

    public interface IMqttClient : IDisposable
    {
        event Func<MqttApplicationMessageReceivedEventArgs, Task> ApplicationMessageReceivedAsync;
        Task<MqttClientConnectResult> ConnectAsync(MqttClientOptions options, CancellationToken cancellationToken = default(CancellationToken));
        Task<MqttClientSubscribeResult> SubscribeAsync(MqttClientSubscribeOptions options, CancellationToken cancellationToken = default(CancellationToken));
        Task<MqttClientPublishResult> PublishAsync(MqttApplicationMessage message, CancellationToken cancellationToken = default(CancellationToken));
        Task DisconnectAsync(MqttClientDisconnectOptions options, CancellationToken cancellationToken = default(CancellationToken));
    }

    internal class MqttClient : IMqttClient
    {
        private TcpClient client;
        private Stream stream;
        private ushort packetId;
        private readonly object writeLock = new object();
        private TaskCompletionSource<byte[]> pending;

        public event Func<MqttApplicationMessageReceivedEventArgs, Task> ApplicationMessageReceivedAsync;

        public async Task<MqttClientConnectResult> ConnectAsync(MqttClientOptions options, CancellationToken cancellationToken = default(CancellationToken))
        {
            client = new TcpClient();
            await client.ConnectAsync(options.Server, options.Port ?? (options.UseTls ? 8883 : 1883));
            stream = client.GetStream();
            if (options.UseTls)
            {
                var ssl = new SslStream(stream);
                await ssl.AuthenticateAsClientAsync(options.Server);
                stream = ssl;
            }
            var body = new MemoryStream();
            WriteString(body, "MQTT");
            body.WriteByte(4);
            body.WriteByte((byte)(0x02 | (options.UserName != null ? 0x80 : 0) | (options.Password != null ? 0x40 : 0)));
            // Keep-alive goes out as zero, which turns it off, and no PINGREQ is ever sent, unlike
            // MQTTnet, whose options default to a 15-second keep-alive.
            body.WriteByte(0);
            body.WriteByte(0);
            WriteString(body, options.ClientId);
            if (options.UserName != null)
                WriteString(body, options.UserName);
            if (options.Password != null)
                WriteString(body, options.Password);
            byte[] connack = await Request(0x10, body.ToArray());
            // A refused connection throws IOException here, where MQTTnet throws
            // MqttConnectingFailedException carrying the connect result.
            if (connack.Length < 2 || connack[1] != 0)
                throw new IOException("MQTT connection refused: " + (connack.Length < 2 ? -1 : connack[1]));
            return new MqttClientConnectResult { ResultCode = connack[1] };
        }

        public async Task<MqttClientSubscribeResult> SubscribeAsync(MqttClientSubscribeOptions options, CancellationToken cancellationToken = default(CancellationToken))
        {
            var body = new MemoryStream();
            packetId++;
            body.WriteByte((byte)(packetId >> 8));
            body.WriteByte((byte)packetId);
            foreach (string topic in options.Topics)
            {
                WriteString(body, topic);
                body.WriteByte(0);
            }
            await Request(0x82, body.ToArray());
            return new MqttClientSubscribeResult();
        }

        public Task<MqttClientPublishResult> PublishAsync(MqttApplicationMessage message, CancellationToken cancellationToken = default(CancellationToken))
        {
            var body = new MemoryStream();
            WriteString(body, message.Topic);
            body.Write(message.PayloadSegment.Array, message.PayloadSegment.Offset, message.PayloadSegment.Count);
            Send(0x30, body.ToArray());
            return Task.FromResult(new MqttClientPublishResult());
        }

        public Task DisconnectAsync(MqttClientDisconnectOptions options, CancellationToken cancellationToken = default(CancellationToken))
        {
            if (stream != null)
                Send(0xE0, new byte[0]);
            Dispose();
            return Task.CompletedTask;
        }

        public void Dispose()
        {
            if (client != null)
                client.Close();
            client = null;
            stream = null;
        }

        private static void WriteString(Stream body, string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            body.WriteByte((byte)(bytes.Length >> 8));
            body.WriteByte((byte)bytes.Length);
            body.Write(bytes, 0, bytes.Length);
        }

        private void Send(byte type, byte[] body)
        {
            var packet = new MemoryStream();
            packet.WriteByte(type);
            int length = body.Length;
            do
            {
                byte digit = (byte)(length % 128);
                length /= 128;
                packet.WriteByte((byte)(digit | (length > 0 ? 0x80 : 0)));
            } while (length > 0);
            packet.Write(body, 0, body.Length);
            lock (writeLock)
                stream.Write(packet.ToArray(), 0, (int)packet.Length);
        }

        /// <summary>Sends a packet and waits for the broker's acknowledge (CONNACK, SUBACK).</summary>
        private Task<byte[]> Request(byte type, byte[] body)
        {
            pending = new TaskCompletionSource<byte[]>();
            Send(type, body);
            if (type == 0x10)
                Task.Run(ReceiveLoop);
            return pending.Task;
        }

        private async Task ReceiveLoop()
        {
            Stream input = stream;
            try
            {
                while (true)
                {
                    int type = input.ReadByte();
                    if (type < 0)
                        break;
                    int length = 0;
                    for (int shift = 0, b; ; shift += 7)
                    {
                        b = input.ReadByte();
                        length |= (b & 0x7F) << shift;
                        if ((b & 0x80) == 0)
                            break;
                    }
                    byte[] body = new byte[length];
                    for (int read = 0; read < length; )
                        read += input.Read(body, read, length - read);

                    if ((type & 0xF0) == 0x30)
                    {
                        int topicLength = body[0] << 8 | body[1];
                        int start = 2 + topicLength + ((type & 0x06) != 0 ? 2 : 0);
                        var message = new MqttApplicationMessage
                        {
                            Topic = Encoding.UTF8.GetString(body, 2, topicLength),
                            PayloadSegment = new ArraySegment<byte>(body, start, body.Length - start)
                        };
                        var handler = ApplicationMessageReceivedAsync;
                        if (handler != null)
                            await handler(new MqttApplicationMessageReceivedEventArgs(message));
                    }
                    else if (pending != null)
                        pending.TrySetResult(body);
                }
            }
            catch (Exception ex)
            {
                pending?.TrySetException(ex);
            }
            pending?.TrySetException(new IOException("MQTT connection closed"));
        }
    }
}
