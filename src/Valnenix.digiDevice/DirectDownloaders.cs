/*
 * Keeps a live set of direct-download devices reachable over Bluetooth, with one BackgroundWorker
 * per connection path. Serial-over-Bluetooth ports are found by searching device interfaces whose
 * description matches a pattern. That search runs once on a timer two seconds after construction
 * and again whenever the shared Connections source raises ConnectionAdded. BLE devices are
 * reported by a DeviceWatcher started through StartDiscovery and are added by the caller through
 * AddConnection. Each worker retries Connect, waits for the DirectDownloader to report an
 * identity, then registers it and raises DirectDownloaderConnected; a lost connection removes it,
 * raises DirectDownloaderDisconnected and starts a new attempt.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices.WindowsRuntime;
using System.Threading;
using Windows.Devices.Enumeration;
using Windows.Foundation;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Görüntülemek ve indirme gerçekleştirmek için bağlı tüm DirectDownloader nesnelerini listeler.
    /// </summary>
    public class DirectDownloaders : IEnumerable
    {
        /// <summary>
        /// Maps a connection path (serial port name or BLE device id) to the worker serving it. An
        /// entry exists from the moment a worker starts, so this map, not downloaders, stops a
        /// second worker from being started for the same path.
        /// </summary>
        private Dictionary<string, BackgroundWorker> connections = new Dictionary<string, BackgroundWorker>();
        /// <summary>
        /// Holds only downloaders that have reported an identity, keyed by ConnectionPath. Worker
        /// threads and enumerators lock on this dictionary while they touch it.
        /// </summary>
        private Dictionary<string, DirectDownloader> downloaders = new Dictionary<string, DirectDownloader>();

        /// <summary>
        /// Non-null only while discovery runs; StopDeviceWatcher sets it back to null.
        /// </summary>
        private DeviceWatcher deviceWatcher;

        /// <summary>
        /// DirectDownloaders sınıfının örneğini oluşturur.
        /// </summary>
        internal DirectDownloaders()
        {
            // Any connection reported by the static Connections source triggers a new serial port
            // scan.
            Connections.ConnectionAdded += Connections_ConnectionAdded;
            // The variable is declared before the Timer is assigned so that the callback can
            // dispose of its own timer. A due time of 2000 ms with period Infinite makes it fire
            // once, so the first scan runs on a pool thread rather than inside the constructor.
            Timer timer = null;
            timer = new Timer(o =>
            {
                timer.Dispose();
                DetectConnections();
            }, null, 2000, Timeout.Infinite);
        }

        /// <summary>
        /// DirectDownloaders nesnesi tarafından kullanılan kaynakları yeniden kullanmak için sınıfı serbest bırakır.
        /// </summary>
        ~DirectDownloaders()
        {
            Close();
        }

        internal void Close()
        {
            // Set first so the connect and identity loops in backgroundWorker_DoWork stop on their
            // next check; it is never reset, so a closed instance does not reconnect.
            closing = true;

            Connections.ConnectionAdded -= Connections_ConnectionAdded;

            try
            {
                foreach (var item in connections.Values)
                {
                    item.CancelAsync();
                    // Messages are pumped while waiting, so that a worker whose completion is
                    // posted back to the calling UI thread can still finish and clear IsBusy.
                    while (item.IsBusy)
                    {
                        global::System.Windows.Forms.Application.DoEvents();
                        Thread.Sleep(1);
                    }
                }
                foreach (var item in downloaders.Values)
                {
                    item.Close();
                }
            }
            catch { }
        }

        /// <summary>
        /// Listedeki DirectDownloader sayısı.
        /// </summary>
        public int Count
        {
            get
            {
                // Counts only identified downloaders; paths that are still connecting are not
                // included.
                return downloaders.Count;
            }
        }

        /// <summary>
        /// DirectDownloaders listesini döndüren foreach yapısında kullanılabilen bir değer döndürür.
        /// </summary>
        public Enumerator GetEnumerator()
        {
            return new Enumerator(downloaders);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new Enumerator(downloaders);
        }

        /// <summary>
        /// Bağlantı yoluna göre DirectDownloader nesnesini alır.
        /// </summary>
        public DirectDownloader this[string connectionPath]
        {
            get
            {
                // An unknown path, or one still waiting for its identity, gives null instead of an
                // exception.
                if (downloaders.ContainsKey(connectionPath))
                    return downloaders[connectionPath];
                else
                    return null;
            }
        }

        #region Bluetooth LE

        /// <summary>
        /// Platformun BluetoothLE'yi destekleyip desteklemediğini denetler.
        /// </summary>
        public bool IsBluetoothLEPlatformSupported
        {
            get
            {
                // The running OS version must be at least 10.0.15063; below that, StartDiscovery
                // and StopDiscovery return without doing anything.
                Version minimumBTLEVersion = new Version(10, 0, 15063);
                return (Environment.OSVersion.Version >= minimumBTLEVersion);
            }
        }

        /// <summary>
        /// BluetoothLE yayın yapan cihazları dinlemeye başlar.
        /// </summary>
        public void StartDiscovery()
        {
            if (!IsBluetoothLEPlatformSupported)
                return;

            // startedDiscovery is static, so the flag is shared by every instance; further
            // StartDiscovery calls anywhere are ignored until StopDiscovery clears it.
            if (startedDiscovery == true)
                return;
            startedDiscovery = true;

            StartDeviceWatcher();
        }

        /// <summary>
        /// BluetoothLE yayın yapan cihazları dinlemeyi bırakır.
        /// </summary>
        public void StopDiscovery()
        {
            if (!IsBluetoothLEPlatformSupported)
                return;

            if (startedDiscovery == false)
                return;

            StopDeviceWatcher();
            startedDiscovery = false;
        }

        void StartDeviceWatcher()
        {
            // The AQS filter restricts the watcher to association endpoints with this protocol id.
            // The requested properties add the address and the connection state to each
            // DeviceInformation that is reported.
            string aqsFilter = "System.Devices.Aep.ProtocolId:=\"{bb7bb05e-5972-42b5-94fc-76eaa7084d49}\"";

            string[] requestedProperties = { "System.Devices.Aep.DeviceAddress", "System.Devices.Aep.IsConnected", "System.Devices.Aep.Bluetooth.Le.IsConnectable" };

            deviceWatcher = DeviceInformation.CreateWatcher(
                    aqsFilter,
                    requestedProperties,
                    DeviceInformationKind.AssociationEndpoint);
            // The handlers are attached before Start so that no early notification is missed.
            deviceWatcher.Added += DeviceWatcher_Added;
            deviceWatcher.Removed += DeviceWatcher_Removed;
            deviceWatcher.Updated += DeviceWatcher_Updated;
            deviceWatcher.Start();
        }

        void StopDeviceWatcher()
        {
            // The handlers are removed before Stop so that late notifications are not handled. The
            // next StartDiscovery builds a new watcher.
            deviceWatcher.Added -= DeviceWatcher_Added;
            deviceWatcher.Removed -= DeviceWatcher_Removed;
            deviceWatcher.Updated -= DeviceWatcher_Updated;

            deviceWatcher.Stop();
            deviceWatcher = null;
        }

        /// <summary>
        /// Only endpoints whose name contains "DIGIBLULE" are probed. A temporary BLE connection
        /// checks that the device is reachable, and the discovered event fires only when Connect
        /// returns true. The probe is always disconnected in finally, so the caller must pass the
        /// id to AddConnection to get a lasting downloader.
        /// </summary>
        async void DeviceWatcher_Added(DeviceWatcher sender, DeviceInformation args)
        {
            // Unnamed endpoints are dropped here, because the Contains call below would throw on
            // null.
            if (args.Name == null)
                return;
            if (args.Name.Contains("DIGIBLULE"))
            {
                BluetoothLEConnection cn = new BluetoothLEConnection(args.Id);

                try
                {
                    if (await cn.Connect())
                        OnBluetoothLEDeviceDiscovered(new BluetoothLEDeviceDiscoveredEventArgs(args.Id, args.Name));
                }
                catch
                {
                }
                finally
                {
                    cn.Disconnect();
                }
            }
        }

        /// <summary>
        /// Removal and update notifications are received but have no effect; a BLE downloader
        /// leaves the list only through ConnectionLost or RemoveConnection.
        /// </summary>
        void DeviceWatcher_Removed(DeviceWatcher sender, DeviceInformationUpdate args)
        {
        }

        void DeviceWatcher_Updated(DeviceWatcher sender, DeviceInformationUpdate args)
        {
        }

        /// <summary>
        /// Occurs when a DirectDownloader is connected.
        /// </summary>
        public event DirectDownloaderConnectionEventHandler DirectDownloaderConnected;

        /// <summary>
        /// Occurs when a DirectDownloader is disconnected.
        /// </summary>
        public event DirectDownloaderConnectionEventHandler DirectDownloaderDisconnected;

        /// <summary>
        /// Raises the DirectDownloaderConnected event.
        /// </summary>
        /// <param name="e">A DirectDownloaderConnectionEventArgs that contains the event data.</param>
        protected virtual void OnDirectDownloaderConnected(DirectDownloaderConnectionEventArgs e)
        {
            if (DirectDownloaderConnected != null)
                DirectDownloaderConnected(this, e);
        }

        /// <summary>
        /// Raises the DirectDownloaderDisconnected event.
        /// </summary>
        /// <param name="e">A DirectDownloaderConnectionEventArgs that contains the event data.</param>
        protected virtual void OnDirectDownloaderDisconnected(DirectDownloaderConnectionEventArgs e)
        {
            if (DirectDownloaderDisconnected != null)
                DirectDownloaderDisconnected(this, e);
        }

        /// <summary>
        /// Occurs when a BluetoothLE device is discovered.
        /// </summary>
        public event BluetoothLEDeviceDiscoveredEventHandler BluetoothLEDeviceDiscovered;

        /// <summary>
        /// Raises the BluetoothLEDeviceDiscovered event.
        /// </summary>
        /// <param name="e">A BluetoothLEDeviceDiscoveredEventArgs that contains the event data.</param>
        protected virtual void OnBluetoothLEDeviceDiscovered(BluetoothLEDeviceDiscoveredEventArgs e)
        {
            if (BluetoothLEDeviceDiscovered != null)
                BluetoothLEDeviceDiscovered(this, e);
        }
        #endregion

        /// <summary>
        /// One run per connection. It applies the configured UI culture to the thread, retries
        /// Connect, then polls every 100 ms until the DirectDownloader exposes an Identity. Once
        /// identified, it registers the downloader, raises the connected event, attaches a
        /// ConnectionLost handler and returns. From then on the downloader works without its
        /// worker, while its path stays in connections until that handler removes it.
        /// </summary>
        async void backgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            Thread.CurrentThread.CurrentUICulture = DeviceManager.Settings.Language;

            BackgroundWorker backgroundWorker = (BackgroundWorker)sender;
            // This is the argument given to RunWorkerAsync: a SerialBluetoothConnection from
            // AddSerialConnection or a BluetoothLEConnection from AddConnection.
            BluetoothConnectionBase connection = (BluetoothConnectionBase)e.Argument;
            DirectDownloader downloader = null;

            while (true)
            {
                // İptal isteği istendiyse iptal edip çıkalım
                if (backgroundWorker.CancellationPending == true)
                {
                    e.Cancel = true;
                    break;
                }

                // Bağlanana kadar 1 saniye arayla dene
                bool connected = false;
                // Retries once a second until connected. Connection exceptions count as a failed
                // attempt; nothing but closing or cancellation ends the loop early.
                while (closing == false && connected == false && backgroundWorker.CancellationPending == false)
                {
                    // The wait comes before each attempt, so even the first Connect is delayed by
                    // one second.
                    Thread.Sleep(1000);

                    try
                    {
                        connected = await connection.Connect();
                    }
                    catch
                    {
                    }
                }

                while (closing == false && backgroundWorker.CancellationPending == false)
                {
                    // The downloader is created once for each worker and reused across polls, so
                    // that its identity can arrive between checks.
                    if (downloader == null)
                        downloader = new DirectDownloader(connection);

                    if (downloader.Identity != null)
                    {
                        // Dictionary.Add throws if the same ConnectionPath is already registered.
                        lock (downloaders)
                            downloaders.Add(downloader.ConnectionPath, downloader);
                        OnDirectDownloaderConnected(new DirectDownloaderConnectionEventArgs(downloader));

                        // How reconnection works depends on the transport: a serial loss rescans
                        // the ports, while a BLE loss re-adds the same device id directly, because
                        // the serial scan never lists BLE devices.
                        switch (downloader.DirectDownloaderType)
                        {
                            case DirectDownloaderType.SerialBluetooth:
                                // The handler removes the path from both maps, disconnects, raises
                                // the disconnect event and waits 500 ms before rescanning. Because
                                // the path is no longer in connections, the scan starts a new
                                // worker for it if the port is still listed.
                                downloader.ConnectionLost += (o, ea) =>
                                {
                                    lock (downloaders)
                                        downloaders.Remove(downloader.ConnectionPath);
                                    connections.Remove(downloader.ConnectionPath);
                                    connection.Disconnect();

                                    OnDirectDownloaderDisconnected(new DirectDownloaderConnectionEventArgs(downloader));

                                    Thread.Sleep(500);

                                    DetectConnections();
                                };
                                // Returning here skips the Disconnect after the inner loop, so the
                                // connection stays open for the registered downloader.
                                return;
                            case DirectDownloaderType.BluetoothLE:
                                downloader.ConnectionLost += (o, ea) =>
                                {
                                    lock (downloaders)
                                        downloaders.Remove(downloader.ConnectionPath);
                                    connections.Remove(downloader.ConnectionPath);
                                    connection.Disconnect();

                                    OnDirectDownloaderDisconnected(new DirectDownloaderConnectionEventArgs(downloader));

                                    Thread.Sleep(500);

                                    // The path is no longer in connections at this point, so
                                    // AddConnection starts a new worker on a new
                                    // BluetoothLEConnection for the same id.
                                    AddConnection(downloader.ConnectionPath);
                                };
                                return;
                        }
                    }

                    // Kimlik bilgilerinin gelmesi için biraz bekliyoruz
                    Thread.Sleep(100);
                }

                // Reached only once closing is set or cancellation is requested. The outer loop
                // then ends on cancellation, or otherwise spins.
                connection.Disconnect();
            }
        }

        private void Connections_ConnectionAdded(object sender, EventArgs e)
        {
            // The configured UI culture is applied to the thread that raises the event before the
            // scan runs on it.
            Thread.CurrentThread.CurrentUICulture = DeviceManager.Settings.Language;

            DetectConnections();
        }

        /// <summary>
        /// Starts a worker for one serial port. Its entry in connections is added after
        /// RunWorkerAsync, so the worker is already running when it appears in the map.
        /// </summary>
        private void AddSerialConnection(string connectionPath)
        {
            SerialBluetoothConnection connection = new SerialBluetoothConnection(connectionPath);

            BackgroundWorker backgroundWorker = new BackgroundWorker();
            backgroundWorker.WorkerSupportsCancellation = true;
            backgroundWorker.DoWork += backgroundWorker_DoWork;

            backgroundWorker.RunWorkerAsync(connection);

            connections.Add(connectionPath, backgroundWorker);
        }

        /// <summary>
        /// Static re-entry guard, shared by all instances: while any instance is scanning, other
        /// calls return at once.
        /// </summary>
        private static bool inDetectConnections = false;
        private static bool startedDiscovery = false;

        private bool closing = false;
        private void DetectConnections()
        {
            // The flag is cleared in finally, so an exception during the scan does not block later
            // scans.
            if (inDetectConnections)
                return;

            try
            {
                inDetectConnections = true;

                //Serial over Bluetooth
                var bluetoothSerialPortList = BluetoothPortList("Serial over Bluetooth", "BTHENUM", "^DIGIBLU_[0-9]*");

                foreach (string connectionPath in bluetoothSerialPortList)
                {
                    // Only ports with no worker yet get one, so repeated scans leave known ports
                    // alone. Ports that have disappeared are not removed here.
                    if (connections.ContainsKey(connectionPath) == false)
                        AddSerialConnection(connectionPath);
                }
            }
            finally
            {
                inDetectConnections = false;
            }
        }

        /// <summary>
        /// Searches device interfaces by description and device id, keeps those whose
        /// DeviceDescription matches the regex in name, and returns their port names. With
        /// "^DIGIBLU_[0-9]*", a device described as "DIGIBLU_12" matches and one described as
        /// "XDIGIBLU" does not. Any exception gives an empty array, so a failed search simply finds
        /// no ports.
        /// </summary>
        private string[] BluetoothPortList(string description, string deviceId, string name)
        {
            try
            {
                ObveRix.Utilities.DeviceInterfaceSearcher searcher = new ObveRix.Utilities.DeviceInterfaceSearcher(description, deviceId);

                ObveRix.Utilities.DeviceInterfaceCollection interfacePathes = searcher.Get();

                List<string> list = new List<string>();
                foreach (ObveRix.Utilities.DeviceInterfacePath interfacePath in interfacePathes)
                {
                    if (global::System.Text.RegularExpressions.Regex.IsMatch(interfacePath.DeviceDescription, name))
                        list.Add(interfacePath.PortName);
                }

                return list.ToArray();
            }
            catch
            {
                return new string[0];
            }
        }

        /// <summary>
        /// The keys are copied when the enumerator is created, so later additions are not seen. A
        /// key removed meanwhile is skipped by MoveNext.
        /// </summary>
        public class Enumerator : IEnumerator
        {
            private DirectDownloader current;
            private Dictionary<string, DirectDownloader> collection;
            private string[] keys;
            private int index = -1;

            internal Enumerator(Dictionary<string, DirectDownloader> collection)
            {
                index = -1;
                this.collection = collection;
                // Takes the same lock the workers use on downloaders, so the keys are not copied
                // while an Add or Remove is under way.
                lock (collection)
                {
                    this.keys = new string[collection.Keys.Count];

                    collection.Keys.CopyTo(keys, 0);
                }
            }

            object IEnumerator.Current
            {
                get { return Current; }
            }

            public DirectDownloader Current
            {
                get
                {
                    if (index == -1 || index > keys.Length)
                        throw new IndexOutOfRangeException("Enumerator not started.");
                    else
                        return current;
                }
            }

            /// <summary>
            /// Each step reads the live dictionary under the lock, so Current is the downloader
            /// present at that step, not at the time of the snapshot.
            /// </summary>
            public bool MoveNext()
            {
                while (index < keys.Length - 1)
                {
                    index++;
                    lock (collection)
                    {
                        if (collection.TryGetValue(keys[index], out current))
                            return true;
                    }
                }
                // Index stays at keys.Length after the end, so further calls keep returning false.
                index = keys.Length;
                return false;
            }

            public void Reset()
            {
                index = -1;
                current = null;
            }
        }

        /// <summary>
        /// Entry point for BLE devices, usually called with the id from
        /// BluetoothLEDeviceDiscovered. An id that already has a worker is ignored. Unlike
        /// discovery, this method does not check platform support.
        /// </summary>
        public void AddConnection(string deviceId)
        {
            if (connections.ContainsKey(deviceId))
                return;

            BluetoothConnectionBase connection = new BluetoothLEConnection(deviceId);

            BackgroundWorker backgroundWorker = new BackgroundWorker();
            backgroundWorker.WorkerSupportsCancellation = true;
            backgroundWorker.DoWork += backgroundWorker_DoWork;

            backgroundWorker.RunWorkerAsync(connection);

            connections.Add(deviceId, backgroundWorker);
        }

        /// <summary>
        /// Cancels the worker and pumps messages until it stops. If the device had been identified,
        /// it is then removed, closed and reported through the disconnect event. If it never got an
        /// identity, only the worker entry is removed and no event is raised.
        /// </summary>
        public void RemoveConnection(string deviceId)
        {
            if (connections.ContainsKey(deviceId) == false)
                return;

            BackgroundWorker backgroundWorker = connections[deviceId];
            backgroundWorker.CancelAsync();
            while (backgroundWorker.IsBusy)
            {
                global::System.Windows.Forms.Application.DoEvents();
                Thread.Sleep(1);
            }

            DirectDownloader downloader;
            lock (downloaders)
            {
                downloaders.TryGetValue(deviceId, out downloader);
                downloaders.Remove(deviceId);
            }
            connections.Remove(deviceId);
            if (downloader != null)
            {
                downloader.Close();

                OnDirectDownloaderDisconnected(new DirectDownloaderConnectionEventArgs(downloader));
            }
        }
    }
}
