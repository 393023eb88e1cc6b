using System.Threading;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Provides properties to configure the digiDevice library.
    /// </summary>
    public class Settings
    {

        /// <summary>
        /// Timeouts are in seconds. The smart card wait of 80 s is much longer than the 2 s local
        /// and 5 s remote request waits. If it is passed to CardRequestTimeout, which expects
        /// tenths, it must be sent as 800.
        /// </summary>
        internal Settings()
        {
            // The language is read from the UI culture of the thread that creates the settings
            // object.
            this.Language = Thread.CurrentThread.CurrentUICulture;
            this.HIDDefaultRequestTimeout = 2;
            this.SerialPortDefaultRequestTimeout = 2;
            this.RemoteDeviceDefaultRequestTimeout = 5;
            this.SmartCardRequestTimeout = 80;
            this.NetworkedDeviceInactivityTimeout = 600;
            this.DisableT1Protocol = false;
            // Null means the port is chosen automatically.
            this.UseSerialPort = null;
        }

        /// <summary>
        /// A <see cref="global::System.Globalization.CultureInfo"/> object that represents the current culture used by digiDevice resources.
        /// </summary>
        public global::System.Globalization.CultureInfo Language { get; set; }

        /// <summary>
        /// Gets or sets read HID device timeout response in seconds.
        /// </summary>
        public int HIDDefaultRequestTimeout { get; set; }

        /// <summary>
        /// Gets or sets read SerialPort device timeout response in seconds.
        /// </summary>
        public int SerialPortDefaultRequestTimeout { get; set; }

        /// <summary>
        /// Gets or sets read TCP/IP, LAN, WAN or Mobile device timeout response in seconds.
        /// </summary>
        public int RemoteDeviceDefaultRequestTimeout { get; set; }

        /// <summary>
        /// Gets or sets the maximum time in seconds that the device waits for a response from the smart card.
        /// </summary>
        public int SmartCardRequestTimeout { get; set; }

        /// <summary>
        /// Gets or sets the maximum time in seconds that the device will allow a client to be idle. The client is forcibly disconnected when it is idle for more than this timeout.
        /// </summary>
        public int NetworkedDeviceInactivityTimeout { get; set; }

        /// <summary>
        /// Indicates whether a serial interface is used to communicate with a smart card. When a serial interface is used, some common smart cards must communicate using the T=1 protocol.
        /// </summary>
        public bool DisableT1Protocol { get; set; }

        /// <summary>
        /// Indicates the name of the serial port that must be used to communicate with the device. If it is null, then the serial port is automatically selected for communicating with the device.
        /// </summary>
        public string  UseSerialPort { get; set; }
    }
}
