/*
 * Handles USB HID licence dongles. LicenceDongles scans for HID devices matching fixed identifiers
 * one second after construction and on every connection add or remove notification. On each scan
 * it opens and acknowledges new paths, reuses known ones, and closes those that have disappeared.
 * Connect and disconnect events are collected during the scan and raised only after the path-keyed
 * dictionary has been replaced, so handlers already see the new list. Each LicenceDongle forwards
 * its connection's data events and reads or writes licences as 8 slots of 4 pages each through
 * protocol commands.
 */
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Threading;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Lisans Donanım Anahtarı cihazının özelliklerini tutar.
    /// </summary>
    public class LicenceDongle
    {
        /// <summary>
        /// Set to null by Close, so commands on this dongle can only be sent before Close.
        /// </summary>
        private ConnectionBase connection;

        /// <summary>
        /// Donanım anahtarındaki lisansları alır ya da yazar.
        /// </summary>
        public Licences Licences
        {
            // Reads slots 0 to 7 page by page. If the first page of a slot starts with 0, the slot
            // counts as empty; otherwise all 4 pages are joined and parsed as one Licence. With
            // slots 0 and 1 used, this sends 2×4 + 6×1 = 14 commands and returns 2 licences. Every
            // access reads the device again.
            get
            {
                Licences result = new Licences();

                for (byte j = 0; j < 8; j++)
                {
                    ByteArray licenceData = new ByteArray(0);

                    for (byte i = 0; i < 4; i++)
                    {
                        byte[] data = connection.ExecuteCommand(Protocol.LicenceReadPage(j, i));

                        // Only the first byte of the first page decides whether a slot is empty;
                        // the later pages are appended whatever they hold.
                        if (i == 0 && data[0] == 0)
                            break;

                        licenceData.Append(data);
                    }

                    if (licenceData.Length > 0)
                        result.Add(new Licence(licenceData.ToBytes()));
                }

                return result;
            }

            // Writes the licences into consecutive slots starting at 0. Each licence's bytes are
            // placed at the start of a 1024-byte buffer, which is sent as four 256-byte pages.
            set
            {
                // The slot counter carries over into the second loop, which therefore starts at
                // the first slot not filled from value.
                byte i = 0;
                foreach (var licence in value)
                {
                    ByteArray data = new ByteArray(1024);
                    data.SetRange(0, licence.ToBytes()); // daha kısa olanların dolgu yapması gerek
                    for (byte j = 0; j < 4; j++)
                        connection.ExecuteCommand(Protocol.LicenceWritePage(i, j, data.Subbyte(j * 256, 256)));
                    i++;
                }
                // Every remaining slot up to 7 is overwritten with pages built by ByteArray(0,
                // 256), so licences left from an earlier write are replaced.
                for (; i < 8; i++)
                {
                    for (byte j = 0; j < 4; j++)
                        connection.ExecuteCommand(Protocol.LicenceWritePage(i, j, new Valnenix.System.ByteArray(0, 256).ToBytes()));
                }
            }
        }

        /// <summary>
        /// LicenceDongle'ı yeniden başlatır.
        /// </summary>
        public void Reboot()
        {
            connection.ExecuteCommand(Protocol.Reboot());
            // The connection is disconnected right after the reboot command, so any later command
            // through this object needs a new connection.
            connection.Disconnect();
        }

        /// <summary>
        /// İmzalanmış seri numarasını döndürür.
        /// </summary>
        /// <value>Bayt formatındaki bir dizi.</value>
        /// <returns>Bayt formatındaki bir dizi.</returns>
        public byte[] GetSignedSerialNumber(byte[] data)
        {
            // The caller's data goes to the device inside the command, and the device's reply is
            // returned as it arrives.
            return connection.ExecuteCommand(Protocol.GetSignedSerialNumber(data));
        }

        /// <summary>
        /// LicenceDongle in Serial Number okur.
        /// </summary>
        internal LicenceDongle(ConnectionBase connection)
        {
            this.connection = connection;
            // The serial number is read once from the HID path and cached; it is not refreshed
            // afterwards.
            this.SerialNumber = ObveRix.Utilities.Hid.SerialNumberString(connection.ConnectionPath);
            connection.DataReceived += connection_DataReceived;
            connection.DataSent += connection_DataSent;
        }

        /// <summary>
        /// LicenceDongle sınıfı tarafından kullanılan kaynakları yeniden kullanmak için sınıfı serbest bırakır.
        /// </summary>
        ~LicenceDongle()
        {
            Close();
        }

        /// <summary>
        /// Unhooks the event forwarding and releases the connection without disconnecting it.
        /// Because of the null check, repeated calls do nothing.
        /// </summary>
        internal void Close()
        {
            if (connection != null)
            {
                connection.DataReceived -= connection_DataReceived;
                connection.DataSent -= connection_DataSent;
                connection = null;
            }
        }

        /// <summary>
        /// LicenceDongle bağlantı portunu okur.
        /// </summary>
        public string ConnectionPath
        {
            get
            {
                return connection.ConnectionPath;
            }
        }

        /// <summary>
        /// LicenceDongle in serial numarasını Alır.
        /// </summary>
        public string SerialNumber
        {
            get;
            private set;
        }

        /// <summary>
        /// Veri alındığında gerçekleşir.
        /// </summary>
        public event DataEventHandler DataReceived;
        /// <summary>
        /// Veri gönderildiğinde gerçekleşir.
        /// </summary>
        public event DataEventHandler DataSent;

        /// <summary>
        /// <b>Raises the DataReceived event.</b>
        /// </summary>
        /// <param name="e">
        /// A <see cref="Valnenix.digiDevice.DataEventArgs">DataEventArgs</see> with the event data.
        /// </param>
        protected virtual void OnDataReceived(DataEventArgs e)
        {
            if (DataReceived != null)
                DataReceived(this, e);
        }

        /// <summary>
        /// <b>Raises the DataSent event.</b>
        /// </summary>
        /// <param name="e">
        /// A <see cref="Valnenix.digiDevice.DataEventArgs">DataEventArgs</see> with the event data.
        /// </param>
        protected virtual void OnDataSent(DataEventArgs e)
        {
            if (DataSent != null)
                DataSent(this, e);
        }

        private void connection_DataReceived(object sender, DataEventArgs e)
        {
            OnDataReceived(e);
        }

        private void connection_DataSent(object sender, DataEventArgs e)
        {
            OnDataSent(e);
        }
    }

    /// <summary>
    /// Bağlı lisans donanım anahtarlarını listeler.
    /// </summary>
    public class LicenceDongles : IEnumerable
    {
        /// <summary>
        /// Keyed by HID path. DetectConnections replaces the whole dictionary instead of editing
        /// it.
        /// </summary>
        private HybridDictionary licenceDongles = new HybridDictionary();

        internal LicenceDongles()
        {
            Connections.ConnectionAdded += Connections_ConnectionAdded;
            Connections.ConnectionRemoved += Connections_ConnectionRemoved;
            // The one-argument Timer constructor creates the timer disabled; Change then schedules
            // a single run after 1000 ms, and the callback disposes of its own timer.
            Timer timer = null;
            timer = new Timer(state =>
            {
                timer.Dispose();
                DetectConnections();
            });
            timer.Change(1000, Timeout.Infinite);
        }

        /// <summary>
        /// LicenceDongles nesnesi tarafından kullanılan kaynakları yeniden kullanmak için sınıfı serbest bırakır.
        /// </summary>
        ~LicenceDongles()
        {
            Close();
        }

        /// <summary>
        /// Only unsubscribes from the Connections source; the dongles in the dictionary are not
        /// closed here.
        /// </summary>
        internal void Close()
        {
            Connections.ConnectionAdded -= Connections_ConnectionAdded;
            Connections.ConnectionRemoved -= Connections_ConnectionRemoved;
        }

        /// <summary>
        /// Tüm LicenceDongles sayısını Alır.
        /// </summary>
        public int Count
        {
            get
            {
                return licenceDongles.Count;
            }
        }

        /// <summary>
        /// Belirtilen bir seri numaraya sahip bir LicenceDongle döndürür.
        /// </summary>
        public LicenceDongle FindDongle(string serialNumber)
        {
            // Linear search that returns the first dongle with an equal serial number, or null.
            foreach (LicenceDongle dongle in licenceDongles.Values)
            {
                if (dongle.SerialNumber == serialNumber)
                    return dongle;
            }

            return null;
        }

        /// <summary>
        /// LicenceDongles listesini döndüren foreach yapısında kullanılabilen bir Enumerator değeri döndürür.
        /// </summary>
        public Enumerator GetEnumerator()
        {
            return new Enumerator(licenceDongles);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new Enumerator(licenceDongles);
        }

        /// <summary>
        /// Bağlantı yoluna göre LicenceDongle nesnesini alır.
        /// </summary>
        public LicenceDongle this[string connectionPath]
        {
            get
            {
                if (licenceDongles.Contains(connectionPath))
                    return (LicenceDongle)licenceDongles[connectionPath];
                else
                    return null;
            }
        }

        /// <summary>
        /// Bir donanım anahtarı bağlandığında gerçekleşir.
        /// </summary>
        public event LicenceDongleConnectionEventHandler LicenceDongleConnected;
        /// <summary>
        /// Bir donanım anahtarının bağlantısı kesildiğinde gerçekleşir.
        /// </summary>
        public event LicenceDongleConnectionEventHandler LicenceDongleDisconnected;

        /// <summary>
        /// <b>Raises the LicenceDongleConnected event.</b>
        /// </summary>
        /// <param name="e">
        /// A <see cref="Valnenix.digiDevice.LicenceDongleConnectionEventArgs">LicenceDongleConnectionEventArgs</see> with the event data.
        /// </param>
        protected virtual void OnLicenceDongleConnected(LicenceDongleConnectionEventArgs e)
        {
            if (LicenceDongleConnected != null)
                LicenceDongleConnected(this, e);
        }

        /// <summary>
        /// <b>Raises the LicenceDongleDisconnected event.</b>
        /// </summary>
        /// <param name="e">
        /// A <see cref="Valnenix.digiDevice.LicenceDongleConnectionEventArgs">LicenceDongleConnectionEventArgs</see> with the event data.
        /// </param>
        protected virtual void OnLicenceDongleDisconnected(LicenceDongleConnectionEventArgs e)
        {
            if (LicenceDongleDisconnected != null)
                LicenceDongleDisconnected(this, e);
        }

        /// <summary>
        /// Static re-entry guard, shared by all instances, so a scan in progress makes every other
        /// call return at once.
        /// </summary>
        static bool inDetectConnections = false;

        private void Connections_ConnectionAdded(object sender, global::System.EventArgs e)
        {
            DetectConnections();
        }

        private void Connections_ConnectionRemoved(object sender, global::System.EventArgs e)
        {
            DetectConnections();
        }

        /// <summary>
        /// A connect or acknowledge failure gives null, so that path is skipped on this scan and
        /// tried again on the next one.
        /// </summary>
        private LicenceDongle AddLicenceDongle(string connectionPath)
        {
            ConnectionBase connection = new HIDConnection(connectionPath);

            try
            {
                connection.Connect();

                connection.ExecuteCommand(Protocol.AskAcknowledge());

                return new LicenceDongle(connection);
            }
            catch
            {
                return null;
            }
        }

        private void DetectConnections()
        {
            if (inDetectConnections)
                return;

            try
            {
                inDetectConnections = true;

                HybridDictionary devices = new HybridDictionary();

                List<global::System.Action> events = new List<global::System.Action>();

                // Each matching HID path is listed once. A known path keeps its existing
                // LicenceDongle, and a new path is opened, and its connect event is queued only if
                // opening succeeds.
                foreach (string path in ObveRix.Utilities.Hid.GetDevices(9835, new ushort[] { 0xe00 }))
                {
                    if (devices.Contains(path) == false)
                    {
                        if (licenceDongles.Contains(path))
                            devices.Add(path, licenceDongles[path]);
                        else
                        {
                            LicenceDongle device = AddLicenceDongle(path);
                            if (device != null)
                            {
                                devices.Add(path, device);
                                events.Add(() => OnLicenceDongleConnected(new LicenceDongleConnectionEventArgs(device)));
                            }
                        }
                    }
                }

                // Dongles whose path is missing from this scan are closed now, and their
                // disconnect events are queued.
                foreach (LicenceDongle device in licenceDongles.Values)
                {
                    if (devices.Contains(device.ConnectionPath) == false)
                    {
                        events.Add(() => OnLicenceDongleDisconnected(new LicenceDongleConnectionEventArgs(device)));
                        device.Close();
                    }
                }

                // The dictionary is swapped before any queued event runs, so handlers see Count
                // and lookups as of this scan.
                licenceDongles = devices;

                foreach (global::System.Action action in events)
                    action();
            }
            finally
            {
                inDetectConnections = false;
            }
        }

        /// <summary>
        /// Bağlı LicenceDongle nesnelerinin listesi için Enumerator.
        /// </summary>
        public class Enumerator : IEnumerator
        {
            private LicenceDongle current;
            private HybridDictionary collection;
            private string[] keys;
            private int index = -1;

            internal Enumerator(HybridDictionary collection)
            {
                index = -1;
                this.collection = collection;
                this.keys = new string[collection.Keys.Count];
                // The keys are copied once, so an enumerator keeps its own list of paths even when
                // the collection changes later.
                collection.Keys.CopyTo(keys, 0);
            }

            /// <summary>
            /// Listedeki geçerli LicenceDongle nesnesini alır.
            /// </summary>
            /// <exception cref="System.IndexOutOfRangeException">Numaralandırma başlatılmadı.</exception>
            public LicenceDongle Current
            {
                get
                {
                    if (index == -1 || index > collection.Count)
                        throw new global::System.IndexOutOfRangeException("Enumerator not started.");
                    else
                        return current;
                }
            }

            object IEnumerator.Current
            {
                get { return Current; }
            }

            /// <summary>
            /// Looks up snapshot keys in the dictionary the enumerator was given. Because
            /// DetectConnections puts a new dictionary in place, an enumerator that already exists
            /// keeps walking the old one.
            /// </summary>
            public bool MoveNext()
            {
                if (index < collection.Count - 1)
                {
                    index++;
                    current = (LicenceDongle)collection[keys[index]];
                    return true;
                }
                else
                {
                    // The index is set past the end, so Current throws and further MoveNext calls
                    // return false.
                    index = collection.Count;
                    return false;
                }
            }

            public void Reset()
            {
                index = -1;
                current = null;
            }
        }
    }
}
