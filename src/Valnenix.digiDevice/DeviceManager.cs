/*
 * Gives one process-wide entry point to collections of devices, card readers, licence dongles,
 * networked devices, direct downloaders and settings. Each collection is created on first access
 * and then reused. The static constructor hooks the Connections events, and the private handlers
 * forward each event to this class's own events with a null sender. Close shuts down five of the
 * collections in parallel, waits for all of them and clears their fields, so a later property
 * access builds a fresh instance.
 */
using System;
using System.Threading.Tasks;

namespace Valnenix.digiDevice
{
    public static class DeviceManager
    {
        static DeviceManager()
        {
            // Runs once, when DeviceManager is first used. Forwarding of Connections events
            // therefore starts only after some member of this class has been touched.
            Connections.ConnectionAdded += Connections_ConnectionAdded;
            Connections.ConnectionRemoved += Connections_ConnectionRemoved;
            Connections.DeviceChange += Connections_DeviceChange;
        }

        private static Devices devices;
        public static Devices Devices
        {
            get
            {
                // Built on first use. Close sets the field back to null, so the next get after
                // Close creates a new collection.
                if (devices == null)
                    devices = new Devices();
                return devices;
            }
        }

        private static CardReaders cardReaders;
        public static CardReaders CardReaders
        {
            get
            {
                if (cardReaders == null)
                    cardReaders = new CardReaders();
                return cardReaders;
            }
        }

        private static LicenceDongles licenceDongles;
        public static LicenceDongles LicenceDongles
        {
            get
            {
                if (licenceDongles == null)
                    licenceDongles = new LicenceDongles();
                return licenceDongles;
            }
        }

        private static NetworkedDevices networkedDevices;
        public static NetworkedDevices NetworkedDevices
        {
            get
            {
                if (networkedDevices == null)
                    networkedDevices = new NetworkedDevices();
                return networkedDevices;
            }
        }

        private static DirectDownloaders directDownloaders;
        public static DirectDownloaders DirectDownloaders
        {
            get
            {
                if (directDownloaders == null)
                    directDownloaders = new DirectDownloaders();
                return directDownloaders;
            }
        }

        private static Settings settings;
        public static Settings Settings
        {
            get
            {
                // Settings is not closed or cleared by Close, so this instance survives it.
                if (settings == null)
                    settings = new Settings();
                return settings;
            }
        }

        public static event EventHandler ConnectionAdded;
        public static event EventHandler ConnectionRemoved;
        public static event DeviceChangeEventHandler DeviceChange;

        public static void Close()
        {
            // Each collection closes on its own thread-pool task, and WaitAll blocks until all
            // five finish. If any Close throws, the other tasks still run, and their exceptions
            // surface together as an AggregateException.
            Task.WaitAll(Task.Run(() =>
            {
                // A collection that was never created is skipped. Calling Close again therefore
                // finds every field null and does nothing.
                if (devices != null)
                {
                    devices.Close();
                    devices = null;
                }
            }), Task.Run(() =>
            {
                if (cardReaders != null)
                {
                    cardReaders.Close();
                    cardReaders = null;
                }
            }), Task.Run(() =>
            {
                if (licenceDongles != null)
                {
                    licenceDongles.Close();
                    licenceDongles = null;
                }
            }), Task.Run(() =>
            {
                if (networkedDevices != null)
                {
                    networkedDevices.Close();
                    networkedDevices = null;
                }
            }), Task.Run(() =>
            {
                if (directDownloaders != null)
                {
                    directDownloaders.Close();
                    directDownloaders = null;
                }
            }));
        }

        private static void Connections_ConnectionAdded(object sender, EventArgs e)
        {
            // Copying the delegate to a local first means that removing the last subscriber
            // between the null check and the call cannot cause a NullReferenceException.
            EventHandler handler = ConnectionAdded;
            // Listeners receive null as the sender instead of the Connections source, together
            // with the original event args.
            if (handler != null)
                handler(null, e);
        }

        private static void Connections_ConnectionRemoved(object sender, EventArgs e)
        {
            EventHandler handler = ConnectionRemoved;
            if (handler != null)
                handler(null, e);
        }

        private static void Connections_DeviceChange(object sender, DeviceChangeEventArgs e)
        {
            DeviceChangeEventHandler handler = DeviceChange;
            if (handler != null)
                handler(null, e);
        }
    }
}
