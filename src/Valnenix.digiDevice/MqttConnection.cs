/*
 * Connects a device, identified by a numeric serial number, to an MQTT broker over TLS and runs
 * blocking request/response commands over it. The constructor derives a topic prefix from the
 * serial number. Connect opens the client, attaches the message handler and subscribes to the
 * CMD/IN topic. ExecuteCommand publishes to CMD/OUT and waits until the handler flags a payload or
 * the request timeout passes. Connect must run before ExecuteCommand, because publishing uses the
 * client that Connect creates.
 */
using MQTTnet;
using MQTTnet.Client;
using MQTTnet.Protocol;
using ObveRix.Cryptography;
using Valnenix.digiDevice.Domain;
using Valnenix.digiDevice.Properties;
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Valnenix.digiDevice;

namespace Valnenix.digiDevice
{
    internal class MqttConnection : ConnectionBase
    {
        #region member fields
        private IMqttClient mqttClient;
        private static MqttFactory mqttFactory = new MqttFactory();
        private readonly string PWD;
        private readonly string unlockCode;
        /// <summary>
        /// Set by the message handler and polled by WaitForResponse.
        /// </summary>
        bool dataReceived;
        #endregion

        #region constructor
        public MqttConnection(string serialNumber, string unlockCode)
        : base(MqttConnection.CreateConnectionPath(serialNumber))
        {
            if (!int.TryParse(serialNumber, out int newSerialNumberInt))
            {
                throw new ArgumentException("serialNumber must be numeric.", "serialNumber");
            }

            // The seed is the last three digits plus one, so it runs from 1 to 1000 for
            // non-negative serials; for serial 12345 it is 345 + 1 = 346.
            int seed = newSerialNumberInt % 1000 + 1;
            // The result is the first segment of both command topics.
            PWD = Numeric.Encrypt(newSerialNumberInt, seed);

            this.unlockCode = unlockCode;
        }
        #endregion

        #region public properties

        public override int DefaultRequestTimeout
        {
            get
            {
                return DeviceManager.Settings.RemoteDeviceDefaultRequestTimeout;
            }
        }

        #endregion

        #region public methods

        public override bool Connect()
        {
            // Releases any previous client first, so repeated calls do not leave an old handler or
            // subscription behind.
            Disconnect();
            try
            {

                mqttClient = mqttFactory.CreateMqttClient();

            
                var mqttClientOptions = new MqttClientOptionsBuilder()
                    .WithTcpServer("mqtt.broker.example")
                    .WithCredentials("MQTT_USERNAME_PLACEHOLDER", "MQTT_PASSWORD_PLACEHOLDER")
                    .WithTlsOptions(o => { o.UseTls(); })
                    .Build();

                // Blocks on the async connect; any failure thrown from Result is wrapped in
                // ConnectFailureException below.
                _ = mqttClient.ConnectAsync(mqttClientOptions, CancellationToken.None).Result;

                // The handler is attached before subscribing, so no reply on the subscribed topic
                // arrives unhandled.
                mqttClient.ApplicationMessageReceivedAsync += mqttClient_ApplicationMessageReceived;

                var subscribeOptions = mqttFactory.CreateSubscribeOptionsBuilder()
                    .WithTopicFilter(f => { f.WithTopic($"{PWD}/{unlockCode}/CMD/IN"); })
                    .Build();

                _ = mqttClient.SubscribeAsync(subscribeOptions, CancellationToken.None).Result;

                return true;
            }
            catch (Exception ex)
            {
                throw new ConnectFailureException(ex);
            }
        }

        public override void Disconnect()
        {
            base.Disconnect();
            // Errors from disconnecting or disposing are swallowed here, so this part does not
            // throw.
            try
            {
                if (mqttClient == null)
                    return;
                // Unhooked before disconnecting so the old client no longer writes into this
                // connection's fields.
                mqttClient.ApplicationMessageReceivedAsync -= mqttClient_ApplicationMessageReceived;

                mqttClient.DisconnectAsync(new MqttClientDisconnectOptionsBuilder()
                                                .WithReason(MqttClientDisconnectOptionsReason.NormalDisconnection)
                                                .Build()).Wait();

                mqttClient.Dispose();
                mqttClient = null;
            }
            catch
            {
            }
        }

        public override byte[] ExecuteCommand(byte[] data)
        {
            // Serializes commands, because they all share the one dataReceived flag and the
            // received buffer.
            lock (commandLock)
            {
                // Cleared before publishing, so a response left over from an earlier command
                // cannot end this wait.
                dataReceived = false;
                LastCommandTime = DateTime.Now;
                OnDataSent(new DataEventArgs(data));

                try
                {
                    var message = new MqttApplicationMessageBuilder()
                        .WithTopic($"{PWD}/{unlockCode}/CMD/OUT")
                        .WithPayloadSegment(new ArraySegment<byte>(data))
                        .Build();
                    
                    _ = mqttClient.PublishAsync(message, CancellationToken.None).Result;
                }
                catch (Exception ex)
                {
                    // When publishing fails, no wait happens and the caller gets
                    // SendFailureException.
                    throw new SendFailureException(ex);
                }
                WaitForResponse();
                return received;
            }
        }

        public static string CreateConnectionPath(string serialNumber)
        {
            return string.Format("MQTT_{0}", serialNumber);
        }
        #endregion

        #region private methods

        private Task mqttClient_ApplicationMessageReceived(MqttApplicationMessageReceivedEventArgs e)
        {
            // Process the received message
            received = e.ApplicationMessage.PayloadSegment.ToArray();
            // The flag is set only after the payload is stored, so the waiting loop reads the new
            // data.
            dataReceived = true;
            return Task.CompletedTask;
        }

        private void WaitForResponse()
        {
            // Sets an absolute deadline: with a RequestTimeout of 5, it is five seconds from now.
            timeout = DateTime.Now.AddSeconds(RequestTimeout);

            while (true)
            {
                if (dataReceived)
                {
                    break;
                }
                else if (DateTime.Now > timeout)
                {
                    throw new AcknowledgeTimeoutException();
                }
                Thread.Sleep(1);
            }
            // Runs only when a response arrived, because a timeout throws before reaching this
            // line.
            ProcessReceived();
        }
        #endregion
    }
}
