/*
 * Runs a background state machine that talks to a vehicle unit through a Bluetooth adapter. It
 * reads the adapter identity, switches the adapter port to K-line, reads static vehicle data once,
 * then polls card slot data about once a second. The public download methods only store what to
 * fetch and set the shared state field. The loop then reconfigures the adapter for transfer,
 * requests each TREP block, prefixes each block with 0x76 and its TREP code, and hands the joined
 * bytes to DownloadComplete. Each step advances the state only if it still holds the value the
 * step started with, so a command or Close set from another thread is kept.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Valnenix.System;
using Valnenix.Files;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Provides methods to obtain static/poll KLine information and download data from a tachograph.
    /// 
    /// On construction, instantiates a task that loops and executes commands to:
    /// 
    /// - Request static KLine data.
    /// - Repeatedly request poll KLine data until stopped.
    /// - Download data.
    /// 
    /// When a download command is received, execution of the poll loop is suspended.
    /// </summary>
    public class DirectDownloader
    {
        /// <summary>
        /// Values of the shared state field that the loop in the constructor switches on; the
        /// public commands and Close write it from other threads while a step is running.
        /// </summary>
        private enum States
        {
            Ready,
            GetDeviceIdentity,
            PrepareKLine,
            GetStaticKLine,
            PollKLine,
            /// <summary>
            /// PollComplete and DownloadComplete are held only during the pause after a step; the
            /// step puts the next state back only if no command replaced the marker in the
            /// meantime.
            /// </summary>
            PollComplete,
            Download,
            DownloadComplete,
            ConnectionLost,
            Stopping
        }

        /// <summary>
        /// Owned by this instance: Close unsubscribes from its events, disconnects it and sets the
        /// field to null.
        /// </summary>
        private BluetoothConnectionBase connection;
        /// <summary>
        /// Set by GetStaticKLine from the manufacturer name; DownloadVehicleUnit reads it to choose
        /// the extended-speed TREPs, and PollKLine reads it to choose the Stoneridge DDS path.
        /// Until the first static read completes it holds the enum's default value.
        /// </summary>
        private ManufacturerCode tachographManufacturer;
        /// <summary>
        /// True only when GetStaticKLine recognised a second generation version; it decides whether
        /// a card download sends the slot byte and which interface version is assumed when TREP 00
        /// is rejected.
        /// </summary>
        private bool tachographGen2;
        /// <summary>
        /// Shared list that is never written: ApplyDownloadInterfaceVersionToTREPs compares against
        /// it with SequenceEqual and builds a new array rather than mapping it in place.
        /// </summary>
        private static readonly byte[] VDOExtendedSpeedTREPs = new byte[] { 0x12, 0x19 };
        // Download variables
        private byte[] TREPS;
        /// <summary>
        /// Downloaded as a second block after TREPS; empty unless extended speed was requested on a
        /// Continental unit.
        /// </summary>
        private byte[] SpecialTREPs;
        /// <summary>
        /// Only CalculateDateRange reads this, to choose the activity period, so it matters only
        /// for vehicle unit downloads.
        /// </summary>
        private DownloadOptions options;
        /// <summary>
        /// Sent as the request parameter of a card download, and only on second generation units.
        /// </summary>
        private byte slotNumber;
        /// <summary>
        /// Running byte count reported through DownloadProgress. Each command resets it,
        /// DownloadTrep adds 255 per full sub-message, and after each TREP block it is overwritten
        /// with the length of the collected data.
        /// </summary>
        private int progressSize;
        // States
        private States state;
        private Task task;    // Background task for state loop
        /// <summary>
        /// Last TachographException caught by PrepareSerial, passed as the inner exception of the
        /// start-failed completion event; the Ready state clears it.
        /// </summary>
        private Exception downloadError;     // Download failed

        #region Events
        /// <summary>
        /// Callers subscribe here; the first two carry the connection's raw traffic, re-raised with
        /// this instance as sender.
        /// </summary>
        public event DataEventHandler DataReceived;
        public event DataEventHandler DataSent;
        public event DownloadCompleteEventHandler DownloadComplete;
        public event DownloadProgressEventHandler DownloadProgress;
        public event EventHandler ConnectionLost;
        public event EventHandler StateChanged;

        #region Event triggers
        protected virtual void OnDataReceived(DataEventArgs e)
        {
            DataReceived?.Invoke(this, e);
        }

        protected virtual void OnDataSent(DataEventArgs e)
        {
            DataSent?.Invoke(this, e);
        }

        protected virtual void OnDownloadComplete(DownloadCompleteEventArgs e)
        {
            DownloadComplete?.Invoke(this, e);
        }

        protected virtual void OnDownloadProgress(DownloadProgressEventArgs e)
        {
            DownloadProgress?.Invoke(this, e);
        }

        protected virtual void OnConnectionLost(EventArgs e)
        {
            ConnectionLost?.Invoke(this, e);
        }

        protected virtual void OnStateChanged(EventArgs e)
        {
            StateChanged?.Invoke(this, e);
        }
        #endregion
        #endregion

        #region Constructors and lifetime

        /// <summary>
        /// Subscribes to the connection's traffic and starts the loop at once, so identification
        /// begins during construction; download commands come later by changing state.
        /// </summary>
        internal DirectDownloader(BluetoothConnectionBase connection)
        {
            this.connection = connection;
            connection.DataReceived += connection_DataReceived;
            connection.DataSent += connection_DataSent;
            state = States.Ready;
            // The loop has no delay of its own: the pauses come from sleeps inside the step
            // methods, and the waiting states fall straight through the switch to the next read of
            // state.
            task = Task.Run(async () =>
            {
                // This state machine is driven by outside commands
                while (true)
                {
                    switch (state)
                    {
                        case States.Ready:
                            // The data here may be stale, so remove it
                            downloadError = null;
                            StaticKLineInfo = null;
                            PollKLineInfo = null;
                            state = States.GetDeviceIdentity;
                            break;
                        case States.GetDeviceIdentity:
                            // A failed identity read is the only failure that ends the task,
                            // through ConnectionLost; Stopping is left in place so the loop still
                            // exits for Close.
                            if (!await GetDeviceIdentity()) { if (state != States.Stopping) { state = States.ConnectionLost; }; }
                            break;
                        case States.PrepareKLine:
                            // K-line, static, poll and download failures restart from Ready unless
                            // Close asked to stop while the step ran.
                            if (!await PrepareKLine()) { if (state != States.Stopping) { state = States.Ready; }; }
                            break;
                        case States.GetStaticKLine:
                            if (!await GetStaticKLine()) { if (state != States.Stopping) { state = States.Ready; }; }
                            break;
                        case States.PollKLine:
                            if (!await PollKLine()) { if (state != States.Stopping) { state = States.Ready; }; }
                            break;
                        case States.PollComplete:
                            // Do nothing - commands drive the state machine
                            break;
                        case States.Download:
                            if (!await Download()) { if (state != States.Stopping) { state = States.Ready; }; }
                            break;
                        case States.DownloadComplete:
                            // Do nothing - commands drive the state machine
                            break;
                        // The event runs on the loop's thread, and returning completes the task;
                        // nothing restarts the loop on this instance afterwards.
                        case States.ConnectionLost:
                            OnConnectionLost(new EventArgs());
                            return;
                        // Returning completes the task, which is the condition Close waits for.
                        case States.Stopping:
                            return;
                    }
                }
            });
        }

        /// <summary>
        /// Runs Close, which blocks until the loop task has finished.
        /// </summary>
        ~DirectDownloader()
        {
            Close();
        }

        /// <summary>
        /// Stopping makes the running step leave its result unpublished and the loop return at its
        /// next pass. The wait checks every 100 ms, so Close blocks for as long as the current
        /// step's sleeps and commands take; only then are the handlers removed and the connection
        /// disconnected.
        /// </summary>
        internal void Close()
        {
            state = States.Stopping;
            while (!task.IsCompleted && !task.IsFaulted)
            {
                Thread.Sleep(100);
            }
            if (connection != null)
            {
                connection.DataReceived -= connection_DataReceived;
                connection.DataSent -= connection_DataSent;
                connection.Disconnect();
                connection = null;
            }
        }

        #endregion

        #region Eventhandlers
        /// <summary>
        /// Re-raises connection traffic so callers can subscribe on this object instead of on the
        /// internal connection.
        /// </summary>
        private void connection_DataReceived(object sender, DataEventArgs e)
        {
            OnDataReceived(e);
        }

        private void connection_DataSent(object sender, DataEventArgs e)
        {
            OnDataSent(e);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Both pass-through properties read the live connection, which Close sets to null.
        /// </summary>
        public string ConnectionPath { get { return connection.ConnectionPath; } }

        public DateTime LastCommandTime { get { return connection.LastCommandTime; } }

        /// <summary>
        /// Device identity string obtained after connection.
        /// </summary>
        public DeviceIdentity Identity { get; private set; }

        /// <summary>
        /// Gets the type of the direct downloader (Bluetooth Classic or Bluetooth LE).
        /// </summary>
        /// <value>
        /// The type of the direct downloader.
        /// </value>
        public DirectDownloaderType DirectDownloaderType
        {
            get
            {
                // A BluetoothLEConnection reports BluetoothLE; every other connection type reports
                // SerialBluetooth.
                if (connection is BluetoothLEConnection)
                {
                    return DirectDownloaderType.BluetoothLE;
                }
                return DirectDownloaderType.SerialBluetooth;
            }
        }

        /// <summary>
        /// KLine static device information obtained after connection.
        /// </summary>
        public StaticKLineInfo StaticKLineInfo { get; private set; }

        /// <summary>
        /// KLine poll device information, constantly updated after connection.
        /// </summary>
        public PollKLineInfo PollKLineInfo { get; private set; }

        #endregion

        #region State machine code

        /// <summary>
        /// Begins download of card number on specified slot.
        /// </summary>
        /// <param name="slotNumber">Card slot number (0 or 1)</param>
        public void DownloadCard(byte slotNumber)
        {
            // TREP 6 alone marks a card download for DownloadTreps; no overview or activity blocks
            // are requested.
            TREPS = new byte[] { 6 };
            SpecialTREPs = Array.Empty<byte>();
            this.slotNumber = slotNumber;
            progressSize = 0;

            // Setting the state is the whole command: the loop acts on it at its next pass through
            // the switch.
            state = States.Download;
        }

        /// <summary>
        /// Begins download of TREPs.
        /// </summary>
        /// <param name="options">Download options</param>
        public void DownloadVehicleUnit(DownloadOptions options)
        {
            // Codes are added in a fixed order with overview first, because CalculateDateRange
            // needs the overview block already collected when the activities block comes up.
            var treps = new List<byte>();

            // Start with basic files
            if (options.Overview) { treps.Add(0x01); }
            // Any Activities value other than Off requests activities; CalculateDateRange later
            // uses the value itself to pick the period.
            if (options.Activities != (byte)DownloadOptions.ActivitiesOptions.Off) { treps.Add(0x02); }
            if (options.EventsFaults) { treps.Add(0x03); }
            if (options.DetailedSpeed) { treps.Add(0x04); }
            if (options.TechnicalData) { treps.Add(0x05); }

            TREPS = treps.ToArray();
            this.options = options;
            // tachographManufacturer comes from the last static read, so before that read
            // completes this check sees the default value and no special TREPs are added.
            if (options.ExtendedSpeed && tachographManufacturer == ManufacturerCode.ContinentalAutomotive)
            {
                // VDO has a special command for format 201-500m
                SpecialTREPs = VDOExtendedSpeedTREPs;
            }
            else
            {
                SpecialTREPs = Array.Empty<byte>();
            }
            slotNumber = 0;
            progressSize = 0;

            state = States.Download;
        }

        #endregion

        #region Accessory code

        /// <summary>
        /// Escapes the adapter to command mode with a pause on each side of the escape bytes,
        /// checks that it answers, then reads its identity. BluetoothPIN derives the PIN from
        /// Identity, so this step must succeed before any port configuration.
        /// </summary>
        private async Task<bool> GetDeviceIdentity()
        {
            try
            {
                Thread.Sleep(500);
                await connection.Send(new byte[] { 0x2B, 0x2B, 0x2B }); // Escape to command mode
                Thread.Sleep(500);
                await connection.ExecuteCommand(Protocol.AskAcknowledge());     // GA
                var data = await connection.ExecuteCommand(Protocol.ConfigRead(Protocol.ConfigSections.DeviceIdentity)); // GA.1
                Identity = new DeviceIdentity(data);
            }
            catch (DigiDeviceException) { return false; }
            // Advances only if no command or Close changed the state while the adapter was being
            // read.
            if (state == States.GetDeviceIdentity)
            {
                state = States.PrepareKLine;
            }
            return true;
        }

        /// <summary>
        /// Switches the adapter port to K-line and leaves command mode with the PIN derived from
        /// Identity. It then opens a communication and diagnostic session with the vehicle unit.
        /// </summary>
        private async Task<bool> PrepareKLine()
        {
            try
            {
                Thread.Sleep(500);
                await connection.Send(new byte[] { 0x2B, 0x2B, 0x2B }); // Escape to command mode
                Thread.Sleep(500);
                await connection.ExecuteCommand(Protocol.AskAcknowledge());     // GA
                await connection.ExecuteCommand(Protocol.ConfigurePort(new byte[] { (byte)'K' })); // GA.2
                await connection.ExecuteCommand(Protocol.ExitCommandMode(ByteArray.FromUInt16(Convert.ToUInt16(BluetoothPIN())))); // GA.E
            }
            catch (DigiDeviceException) { return false; }
            try
            {
                // KLine is up, start communications with the VU
                await connection.ExecuteVUCommand(VehicleUnitProtocol.StartCommunications());   // KA
                await connection.ExecuteVUCommand(VehicleUnitProtocol.StartDiagnostic());       // KB
            }
            catch (DigiDeviceException)
            {
                // A vehicle unit that refuses the session causes a 5 second pause before the loop
                // falls back to Ready and starts again.
                Thread.Sleep(5000);
                return false;
            }
            if (state == States.PrepareKLine)
            {
                state = States.GetStaticKLine;      // Proceed to download
            }
            return true;
        }

        /// <summary>
        /// Reads the manufacturer, part and software numbers, derives a version and generation from
        /// them, then reads vehicle identity and due dates. The result is published only when every
        /// required read succeeds.
        /// </summary>
        private async Task<bool> GetStaticKLine()
        {
            var info = new StaticKLineInfo();
            try
            {
                var data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographManufacturer));
                // Very old VDO versions (back to v1.0.1) return manufacturer name of 36 bytes followed by weird data - so compare length and only take first 36 bytes as manufacturer name if so
                string manufacturerName;
                // Both branches read from offset 3, past the 3-byte reply header.
                if ((data[3] & 255) <= 16)
                {
                    manufacturerName = ByteArray.ToString(data, 3, 36).Trim();
                }
                else
                {
                    manufacturerName = ByteArray.ToIA5String(data, 3, data.Length - 3);
                }

                // Matching is by substring. "Continental", "Siemens" and "Stoneridge" are
                // case-sensitive, while "intellic" and "ASELSAN" match in any case. A name
                // matching none of them gives Unknown, which skips version parsing.
                if (manufacturerName.Contains("Continental") || manufacturerName.Contains("Siemens"))
                {
                    tachographManufacturer = ManufacturerCode.ContinentalAutomotive;
                }
                else if (manufacturerName.Contains("Stoneridge"))
                {
                    tachographManufacturer = ManufacturerCode.StoneridgeElectronics;
                }
                else if (manufacturerName.ToLower().Contains("intellic"))
                {
                    tachographManufacturer = ManufacturerCode.Intellic;
                }
                else if (manufacturerName.ToUpper().Contains("ASELSAN"))
                {
                    tachographManufacturer = ManufacturerCode.ASELSAN;
                }
                else
                {
                    tachographManufacturer = ManufacturerCode.Unknown;
                }

                info.vuManufacturerName = manufacturerName;
                info.ManufacturerCode = tachographManufacturer;

                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographPartNumber));
                info.vuPartNumber = ByteArray.ToIA5String(data, 3, data.Length - 3).Trim();

                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographSoftwareNumber));
                info.vuSoftwareNumber = ByteArray.ToIA5String(data, 3, data.Length - 3).Trim();
            }
            catch (DigiDeviceException)
            {
                return false;
            }

            // Reset before parsing, so a parse failure in the catch-all below leaves the unit
            // treated as first generation.
            tachographGen2 = false;
            try
            {
                // ======================================================================
                // Stoneridge
                //
                // part numbers 900773 and 900784 == version 8.1
                // part numbers 900588 and 900653 == version 8.0
                // ======================================================================
                if (info.ManufacturerCode == ManufacturerCode.StoneridgeElectronics)
                {
                    // Only the four listed part numbers mark a Stoneridge unit as second
                    // generation; versions parsed after T or R leave the flag false.
                    if (info.vuPartNumber.Contains("900773") || info.vuPartNumber.Contains("900784"))
                    {
                        info.TachographVersion = 8.1m;
                        tachographGen2 = true;
                    }
                    else if (info.vuPartNumber.Contains("900588") || info.vuPartNumber.Contains("900653"))
                    {
                        info.TachographVersion = 8.0m;
                        tachographGen2 = true;
                    }
                    // Otherwise the version follows a "T" in the part number
                    else if (info.vuPartNumber.Contains("T"))
                    {
                        // Everything after the first T is parsed, so a part number ending "T7.2"
                        // gives 7.2; non-numeric text there throws into the empty catch.
                        info.TachographVersion = decimal.Parse(info.vuPartNumber.Substring(info.vuPartNumber.IndexOf("T") + 1));
                    }
                    // or follows an "R" in the part number
                    else if (info.vuPartNumber.Contains("R"))
                    {
                        info.TachographVersion = decimal.Parse(info.vuPartNumber.Substring(info.vuPartNumber.IndexOf("R") + 1));
                    }
                }
                // ======================================================================
                // Continental
                // ======================================================================
                else if (info.ManufacturerCode == ManufacturerCode.ContinentalAutomotive)
                {
                    // A software number of "41" gives 4.1, which counts as second generation; any
                    // value below 40 gives a version under 4.0 and first generation.
                    info.TachographVersion = decimal.Parse(info.vuSoftwareNumber) / 10m;
                    tachographGen2 = (info.TachographVersion >= 4.0m);
                }
                // ======================================================================
                // Intellic
                // ======================================================================
                else if (info.ManufacturerCode == ManufacturerCode.Intellic)
                {
                    // EFAS-4.x.x
                    if (info.vuPartNumber.StartsWith("EFAS-"))
                    {
                        // The version runs from after "EFAS-" to the next space, so "EFAS-4.10.2
                        // X" gives "4.10.2", which parses as 4.10 and counts as second generation.
                        // With no space after the prefix, IndexOf returns -1, Substring throws,
                        // and the catch leaves the version unset.
                        string version = info.vuPartNumber.Substring(5, info.vuPartNumber.IndexOf(" ", 5) - 5);
                        info.TachographVersion = ParseIntellicVersion(version);
                        tachographGen2 = (info.TachographVersion >= 4.10m);
                    }
                }
                // ======================================================================
                // ASELSAN
                // ======================================================================
                else if (tachographManufacturer == ManufacturerCode.ASELSAN)
                {
                    info.TachographVersion = decimal.Parse(info.vuSoftwareNumber);
                    tachographGen2 = false; //not gen2.
                }
            }
            catch { }
            info.TachographGen2 = tachographGen2;

            try
            {
                var data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.VehicleIdentificationNumber));
                // Fixed-width fields after the 3-byte header: 17 characters of VIN, 3 bytes of
                // member state decoded with TachographEncoding.GetEncoding(1), and 14 bytes of
                // registration.
                info.VIN = ByteArray.ToIA5String(data, 3, 17).Trim();
                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.RegisteringMemberState));
                info.RMS = TachographEncoding.GetEncoding(1).GetString(ByteArray.Subbyte(data, 3, 3)).Trim();
                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.VehicleRegistration));
                info.VRN = ByteArray.ToString(data, 3, 14).Trim();

                // An empty reply leaves the date unset instead of failing the read; the
                // calibration date gets the same length check.
                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographNextMandatoryDownloadDate), true);
                if (data.Length > 0)
                {
                    info.NextDownloadDate = ByteArray.ToFMSDate(data, 3);
                }

                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.NextCalibrationDate));
                if (data.Length > 0)
                {
                    info.NextCalibrationDate = ByteArray.ToFMSDate(data, 3);
                }
            }
            catch (DigiDeviceException)
            {
                return false;
            }
            // A state set meanwhile is kept: a download command would be lost, and over Stopping
            // Close would wait forever.
            if (state != States.GetStaticKLine) { StaticKLineInfo = info; return true; }
            state = States.PollComplete;     // Suppress polling until the next poll call
            StaticKLineInfo = info;
            // StaticKLineInfo is published inside this 500 ms window, and polling starts after it
            // only if no command arrived meanwhile.
            Thread.Sleep(500);
            if (state == States.PollComplete) { state = States.PollKLine; }

            return true;
        }

        /// <summary>
        /// Builds a fresh snapshot of both card slots each cycle. Fields start as Unknown or unset
        /// and are filled only from non-empty replies, so a missing reply shows as unknown instead
        /// of keeping the previous cycle's value.
        /// </summary>
        private async Task<bool> PollKLine()
        {
            var info = new PollKLineInfo();
            try
            {
                // Slot 1
                info.Slot1.CardPresent = CardPresent.Unknown;
                var data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographCardSlot1), true);
                // The presence value is the byte after the 3-byte header, cast directly to
                // CardPresent.
                if (data.Length > 0) { info.Slot1.CardPresent = (CardPresent)data[3]; }

                // Slot 2
                info.Slot2.CardPresent = CardPresent.Unknown;
                data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TachographCardSlot2), true);
                if (data.Length > 0) { info.Slot2.CardPresent = (CardPresent)data[3]; }

                // Any non-zero presence value reads the card number and names; in the CDA branch
                // below, the dates are read only for DriverCard.
                if (info.Slot1.CardPresent > 0)
                {
                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.DriverIdentificationSlot1), true);
                    // A 22-byte reply holds the 14-character card number at offset 6; any other
                    // non-empty reply holds it at offset 3.
                    if (data.Length == 22)
                    {
                        info.Slot1.CardNumber = ByteArray.ToIA5String(data, 6, 14);
                    }
                    else if (data.Length > 0)
                    {
                        info.Slot1.CardNumber = ByteArray.ToIA5String(data, 3, 14);
                    }

                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.DriverNameSlot1), true);
                    if (data.Length > 0)
                    {
                        // Names are two 36-byte fields: surname from offset 3 and first names from
                        // offset 39.
                        info.Slot1.DriverSurname = ByteArray.ToString(data, 3, 36).Trim();
                        info.Slot1.DriverFirstNames = ByteArray.ToString(data, 39, 36).Trim();
                    }

                }

                if (info.Slot2.CardPresent > 0)
                {
                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.DriverIdentificationSlot2), true);
                    if (data.Length == 22)
                    {
                        info.Slot2.CardNumber = ByteArray.ToIA5String(data, 6, 14);
                    }
                    else if (data.Length > 0)
                    {
                        info.Slot2.CardNumber = ByteArray.ToIA5String(data, 3, 14);
                    }

                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.DriverNameSlot2), true);
                    if (data.Length > 0)
                    {
                        info.Slot2.DriverSurname = ByteArray.ToString(data, 3, 36).Trim();
                        info.Slot2.DriverFirstNames = ByteArray.ToString(data, 39, 36).Trim();
                    }
                }

                // Check the DDS format of a Stoneridge tacho
                int ddsFormat = -1;     // Format is not supported
                // ddsFormat stays -1 for other manufacturers, which forces the CDA branch; a
                // Stoneridge unit that gives no format reply keeps 0 and uses the DSv1 branch.
                if (tachographManufacturer == ManufacturerCode.StoneridgeElectronics)
                {
                    ddsFormat = 0;
                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.StoneridgeDDSFormat), true);
                    if (data.Length > 0) { ddsFormat = data[3]; }
                }
                if (ddsFormat == 0)
                {
                    // This is a DSv1 format implementation - it provides accurate "to date" times by adding the
                    // "days left" to the current vehicle date
                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.CurrentDateTime), true);
                    // Without a current date the days-left values cannot be turned into dates.
                    bool hasCurrentDate = data.Length > 0;
                    DateTime currentDate = hasCurrentDate ? ByteArray.ToFMSDateTime(data, 3) : default(DateTime);

                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TimeLeftToExpiredCard), true);
                    if (hasCurrentDate && data.Length > 0)
                    {
                        // The days-left byte is added to the vehicle's current date, so 30 gives
                        // the current date plus 30 days; values of 250 and above leave the date
                        // unset. This branch fills slot 1 only.
                        if (data[3] < 250) { info.Slot1.DriverCardExpiryDate = currentDate.AddDays(data[3]); }
                    }

                    data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.TimeLeftToDownloadCard), true);
                    if (hasCurrentDate && data.Length > 0)
                    {
                        if (data[3] < 250) { info.Slot1.DriverNextDownloadDue = currentDate.AddDays(data[3]); }
                    }
                }
                else
                {
                    // Normal CDA format - slightly less accurate but still gives expiry dates and downloading dates as dates are "whole"
                    if (info.Slot1.CardPresent == CardPresent.DriverCard)
                    {
                        data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.Driver1CardExpiryDate), true);
                        if (data.Length > 0)
                        {
                            info.Slot1.DriverCardExpiryDate = ByteArray.ToFMSDate(data, 3);
                        }

                        data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.Driver1CardNextMandatoryDownloadDate), true);
                        if (data.Length > 0)
                        {
                            info.Slot1.DriverNextDownloadDue = ByteArray.ToFMSDate(data, 3);
                        }
                    }

                    if (info.Slot2.CardPresent == CardPresent.DriverCard)
                    {
                        data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.Driver2CardExpiryDate), true);
                        if (data.Length > 0)
                        {
                            info.Slot2.DriverCardExpiryDate = ByteArray.ToFMSDate(data, 3);
                        }

                        data = await connection.ExecuteVUCommand(VehicleUnitProtocol.ReadDataByIdentifier(ReadDataIdentifier.Driver2CardNextMandatoryDownloadDate), true);
                        if (data.Length > 0)
                        {
                            info.Slot2.DriverNextDownloadDue = ByteArray.ToFMSDate(data, 3);
                        }
                    }
                }
            }
            catch (DigiDeviceException)
            {
                return false;
            }
            // If a command or Close changed the state during the poll, the snapshot is dropped
            // unpublished and the new state is left alone.
            if (state != States.PollKLine) { return true; }
            state = States.PollComplete;     // Suppress polling for a while
            PollKLineInfo = info;
            // StateChanged is raised on another task so that slow handlers do not hold up the
            // loop; a handler may therefore run after the next poll has started.
            Task.Run(() =>
            {
                OnStateChanged(EventArgs.Empty);
            });
            // This one-second pause sets the poll rate; a download command set during it replaces
            // PollComplete and is kept.
            Thread.Sleep(1000);
            if (state == States.PollComplete) { state = States.PollKLine; }

            return true;
        }

        /// <summary>
        /// Prepares the adapter and vehicle unit for transfer, collects TREPS and then SpecialTREPs
        /// as separate byte blocks, and closes the session. It raises DownloadComplete once on each
        /// path except a stop requested during the download.
        /// </summary>
        private async Task<bool> Download()
        {
            if (!await PrepareSerial())
            {
                OnDownloadComplete(new DownloadCompleteEventArgs(new ApplicationException(Valnenix.digiDevice.Properties.Resources.DownloadStartFailed, downloadError)));
                return false;
            }

            var files = new List<byte[]>();
            try
            {
                if (TREPS.Length > 0)
                {
                    (bool result, byte[] data) = await DownloadTreps(TREPS);
                    // A false result means DownloadTreps has already raised DownloadComplete with
                    // the error, so nothing more is raised here.
                    if (!result) { return false; }
                    files.Add(data);
                }

                if (SpecialTREPs.Length > 0)
                {
                    (bool result, byte[] data) = await DownloadTreps(SpecialTREPs);
                    if (!result) { return false; }
                    files.Add(data);
                }
            }
            catch (Exception ex)
            {
                OnDownloadComplete(new DownloadCompleteEventArgs(new ApplicationException(Valnenix.digiDevice.Properties.Resources.DownloadFailed, ex)));
                return false;
            }

            // Download complete.  Stop communications.
            try
            {
                // Sent without waiting for replies, and errors are ignored, since the data has
                // already been collected.
                await connection.Send(VehicleUnitProtocol.RequestTransferExit());     // XX.1
                await connection.Send(VehicleUnitProtocol.StopCommunications());      // KZ
            }
            catch (DigiDeviceException) { }

            // Under Stopping the collected files are not delivered and the state is left for the
            // loop to exit.
            if (state == States.Stopping) { return true; }
            state = States.DownloadComplete;     // Suppress download for a while, and suppress polling
            OnDownloadComplete(new DownloadCompleteEventArgs(files.AsReadOnly()));
            Thread.Sleep(1000);
            // Going back to Ready makes the loop re-identify the adapter and switch it back to
            // K-line before polling resumes.
            if (state == States.DownloadComplete) { state = States.Ready; }

            return true;
        }

        /// <summary>
        /// Uses the same escape and PIN sequence as PrepareKLine but with port 'V', then opens a
        /// diagnostic session, optionally switches to high baud rate and requests the upload. On
        /// failure the exception is kept in downloadError for the caller's event.
        /// </summary>
        private async Task<bool> PrepareSerial()
        {
            try
            {
                // Escape to GA
                Thread.Sleep(500);
                await connection.Send(new byte[] { 0x2B, 0x2B, 0x2B });
                Thread.Sleep(500);
                await connection.ExecuteCommand(Protocol.AskAcknowledge());

                // Configure port to V
                await connection.ExecuteCommand(Protocol.ConfigurePort(new byte[] { (byte)'V' }));
                // Exit GA
                await connection.ExecuteCommand(Protocol.ExitCommandMode(ByteArray.FromUInt16(Convert.ToUInt16(BluetoothPIN()))));
            }
            catch (TachographException ex)
            {
                downloadError = ex;
                return false;
            }

            // Block 2
            try
            {
                // Retries start-communications only on error code 0xF0, at most 5 attempts 2
                // seconds apart: attempts 1 to 4 wait and retry, and a fifth failure is rethrown
                // to the outer catch.
                var attempt = 0;
                while (true)
                {
                    try
                    {
                        attempt++;
                        // KA - but can fail if at high speed while poll cycle was running.  So try again.
                        await connection.ExecuteVUCommand(VehicleUnitProtocol.StartCommunications());
                        break;
                    }
                    catch (TachographException ex)
                    {
                        if (ex.ErrorCode != null && ex.ErrorCode[0] == 0xF0 && attempt < 5)
                        {
                            Thread.Sleep(2000);
                        }
                        else throw;
                    }
                }
                await connection.ExecuteVUCommand(VehicleUnitProtocol.StartDiagnostic());     // KB
                // Check baud rate set confirmation
                bool success = false;
                // If the vehicle unit accepts the baud rate check, both the unit and the adapter
                // port are switched; otherwise the transfer stays at the current rate.
                try
                {
                    await connection.ExecuteVUCommand(VehicleUnitProtocol.VerifyBaudRate(5));   // XX.2
                    success = true;
                }
                catch (TachographException) { } // Ignore any errors (not all tachos support high speed here)
                if (success)
                {
                    // The adapter must follow the vehicle unit to the new rate, so it is escaped
                    // to command mode and its port reconfigured before the upload request.
                    await connection.Send(VehicleUnitProtocol.TransitionBaudRate());   // XX.3 - don't wait for response as the VU transitions now
                    Thread.Sleep(500); // Wait for baud rate to actually transition
                    await connection.Send(new byte[] { 0x2B, 0x2B, 0x2B }); // Escape to command mode
                    Thread.Sleep(500);
                    await connection.ExecuteCommand(Protocol.AskAcknowledge());     // GA
                    await connection.ExecuteCommand(Protocol.ConfigurePort(new byte[] { 0x53, 0x00, 0x01, 0xC2, 0x00, 0x01, 0x13, 0x88 })); // GA.SX High baud rate
                    await connection.ExecuteCommand(Protocol.ExitCommandMode(ByteArray.FromUInt16(Convert.ToUInt16(BluetoothPIN())))); // GA.E
                }
                // Request upload
                await connection.ExecuteVUCommand(VehicleUnitProtocol.RequestUpload());     // XX.4
            }
            catch (TachographException ex)
            {
                downloadError = ex;
                Thread.Sleep(5000);
                return false;
            }

            return true;
        }

        /// <summary>
        /// The card path returns a single TREP 6 block. The vehicle unit path first reads TREP 00
        /// to learn the interface version, maps the requested codes, then appends each block behind
        /// a 0x76 and TREP prefix, which is how CalculateDateRange finds the overview.
        /// </summary>
        private async Task<(bool result, byte[] data)> DownloadTreps(byte[] treps)
        {
            if (treps.Length == 1 && treps[0] == (byte)0x06)
            {
                // Card download only
                try
                {
                    byte[] cardData;
                    if (tachographGen2)
                    {
                        // Second generation units get the slot byte as the request parameter;
                        // first generation units get an empty parameter.
                        cardData = await DownloadTrep(0x06, slotNumber);
                    }
                    else
                    {
                        cardData = await DownloadTrep(0x06);
                    }

                    return (true, cardData);
                }
                catch (TachographException ex)
                {
                    OnDownloadComplete(new DownloadCompleteEventArgs(ex));
                    return (false, Array.Empty<byte>());
                }
            }
            var received = new ByteArray(0);
            // Kept only when the unit rejects TREP 00 with 7F 36 12; otherwise the first two reply
            // bytes are read as BCD, so 01 00 gives "0100".
            var downloadInterfaceVersion = tachographGen2 ? "0100" : "0000";    // Assume version gen2 V1 Consolidated
            // Always start by downloading VU overview with 00
            try
            {
                var data = await DownloadTrep(0x00);
                // Older tacho versions may not implement this
                downloadInterfaceVersion = ByteArray.ToBCDString(data, 0, 2);
                received.Append(new byte[] { 0x76, 0x00 });
                received.Append(data);
            }
            catch (TachographException ex)
            {
                // Requested command "0076 00" out of range
                // Ignore this as the tacho doesn't support download interface version
                if (ex.ErrorCode == null || !ex.ErrorCode.SequenceEqual(new byte[] { 0x7F, 0x36, 0x12 }))
                {
                    throw;
                }
            }
            // The array passed in is rewritten in place by the mapping, so TREPS itself holds the
            // mapped codes afterwards; the VDO special list is copied first.
            treps = ApplyDownloadInterfaceVersionToTREPs(treps, downloadInterfaceVersion);    // Make sure we're using consolidated TREPs if available
            foreach (byte trep in treps)
            {
                // Activity codes in all three numberings are fetched one day at a time over the
                // range from CalculateDateRange, which reads the overview block already in
                // received.
                if (trep == 0x02 || trep == 0x22 || trep == 0x32)
                {
                    TimeReal activityStartDate;
                    TimeReal activityEndDate;
                    CalculateDateRange(received.ToBytes(), out activityStartDate, out activityEndDate);
                    byte[] buffer = new byte[] { };
                    byte[] data = new byte[] { };
                    var downloadDate = activityStartDate;
                    // Each day's reply waits in buffer and is written only once the next day has
                    // succeeded. Fetching days 1, 2 and 3 appends day 1 when day 2 arrives, day 2
                    // when day 3 arrives, and day 3 after the loop. This lets a reset drop the
                    // latest buffered day and fetch it again.
                    while (downloadDate <= activityEndDate)
                    {
                        try
                        {
                            data = await DownloadTrep(trep, downloadDate);
                        }
                        catch (TachographException ex)
                        {
                            if (ex.ErrorCode != null &&
                                (ex.ErrorCode.SequenceEqual(new byte[] { 0x7F, 0x36, 0x10 }) ||    // Requested command "007X 01" with attribute "FA xx" out of range: Period of downloadable data is not available
                                 ex.ErrorCode.SequenceEqual(new byte[] { 0x7F, 0x36, 0xFA })))     // Insufficient records stored in the Activity file, for the requested date
                            {
                                // A day with no stored data becomes an empty block, which is later
                                // skipped rather than written with a prefix.
                                data = new byte[] { }; // Empty data - just carry on
                            }
                            else if (ex.ErrorCode != null && ex.ErrorCode.SequenceEqual(new byte[] { 0x7F, 0x36, 0x22 }))
                            {
                                // Tachograph communications have been reset
                                // So restart entire connection sequence and retry from the discarded day
                                if (!await PrepareSerial())
                                {
                                    OnDownloadComplete(new DownloadCompleteEventArgs(new ApplicationException(Valnenix.digiDevice.Properties.Resources.DownloadStartFailed, downloadError)));
                                    return (false, Array.Empty<byte>());
                                }
                                // The loop steps back to the buffered day if there is one, else it
                                // requests the same date again on the restarted connection.
                                if (buffer.Length > 0) { downloadDate = downloadDate.AddDays(-1); }
                                buffer = new byte[] { }; // Discard buffered data
                                // continue skips the date increment: with days 1 and 2 fetched and
                                // day 3 reset, buffered day 2 is dropped and requested again.
                                continue;
                            }
                            else
                            {
                                // Any other error ends the whole download with that error, and the
                                // partial data is discarded.
                                OnDownloadComplete(new DownloadCompleteEventArgs(ex));
                                return (false, Array.Empty<byte>());
                            }
                        }
                        if (buffer.Length > 0)
                        {
                            received.Append(new byte[] { 0x76, trep });
                            received.Append(buffer);
                            progressSize = received.Length;
                            OnDownloadProgress(new DownloadProgressEventArgs(progressSize));
                        }
                        buffer = data;
                        downloadDate = downloadDate.AddDays(1);
                    }
                    // After the loop, data equals buffer, so this writes the last day; an empty
                    // last day, or a range with no days, adds nothing.
                    if (data.Length > 0)
                    {
                        received.Append(new byte[] { 0x76, trep });
                        received.Append(data);
                        progressSize = received.Length;
                    }
                }
                else
                {
                    // Other codes are fetched with one request each and no date parameter.
                    received.Append(new byte[] { 0x76, trep });
                    var data = await DownloadTrep(trep);
                    received.Append(data);
                    progressSize = received.Length;
                }
                // Progress is reported once per code after its block is complete, on top of the
                // per-sub-message reports from DownloadTrep.
                OnDownloadProgress(new DownloadProgressEventArgs(progressSize));
            }
            return (true, received.ToBytes());
        }

        /// <summary>
        /// The overloads turn the request parameter into bytes: a date through FromTimeReal, a slot
        /// as one byte, or nothing at all.
        /// </summary>
        private async Task<byte[]> DownloadTrep(byte trep, TimeReal date)
        {
            return await DownloadTrep(trep, ByteArray.FromTimeReal(date));
        }
        private async Task<byte[]> DownloadTrep(byte trep, byte slot)
        {
            return await DownloadTrep(trep, new byte[] { slot });
        }
        private async Task<byte[]> DownloadTrep(byte trep)
        {
            return await DownloadTrep(trep, new byte[] { });
        }
        /// <summary>
        /// A reply length of exactly 255 means more sub-messages follow. Such replies drop a 4-byte
        /// header each and are acknowledged with a counter starting at 2 until a shorter reply ends
        /// the chain. A single short reply drops a 2-byte header instead.
        /// </summary>
        private async Task<byte[]> DownloadTrep(byte trep, byte[] data)
        {
            var received = new ByteArray(0);
            var vu_resp = await connection.ExecuteVUCommand(VehicleUnitProtocol.TransferDataRequest(trep, data));
            if (vu_resp.Length != 0xFF)
            {
                received.Append(ByteArray.Subbyte(vu_resp, 2, vu_resp.Length - 2));                // Avoid any headers
            }
            else
            {
                ushort msgC = 0x01;
                while (true)
                {
                    received.Append(ByteArray.Subbyte(vu_resp, 4, vu_resp.Length - 4));                // Avoid any headers

                    if (vu_resp.Length != 0xFF) { break; } // An 0xFF length means more data to follow - else we're done

                    progressSize += 255;
                    OnDownloadProgress(new DownloadProgressEventArgs(progressSize));
                    vu_resp = await connection.ExecuteVUCommand(VehicleUnitProtocol.AcknowledgeSubMessage(0x76, ++msgC));
                }
            }
            return (received.ToBytes());
        }

        /// <summary>
        /// Converts treps to use consolidated format
        /// </summary>
        /// <param name="treps"></param>
        /// <param name="downloadInterfaceVersion"></param>
        /// <returns></returns>
        private static byte[] ApplyDownloadInterfaceVersionToTREPs(byte[] treps, string downloadInterfaceVersion)
        {
            if (treps.SequenceEqual(VDOExtendedSpeedTREPs))
            {
                if (downloadInterfaceVersion == "0100")
                {
                    treps = ByteArray.Concat(new byte[] { 0x01, 0x05 }, VDOExtendedSpeedTREPs);
                }
                else
                {
                    treps = ByteArray.Concat(new byte[] { 0x01 }, VDOExtendedSpeedTREPs);
                }
            }
            for (int b = 0; b < treps.Length; b++)
            {
                if (downloadInterfaceVersion == "0100")
                {
                    switch (treps[b])
                    {
                        case 0x1:
                            treps[b] = 0x21;
                            break;
                        case 0x2:
                            treps[b] = 0x22;
                            break;
                        case 0x3:
                            treps[b] = 0x23;
                            break;
                        case 0x4:
                            treps[b] = 0x24;
                            break;
                        case 0x5:
                            treps[b] = 0x25;
                            break;
                    }
                }
                else if (downloadInterfaceVersion == "0101")
                {
                    switch (treps[b])
                    {
                        case 0x1:
                            treps[b] = 0x31;
                            break;
                        case 0x2:
                            treps[b] = 0x32;
                            break;
                        case 0x3:
                            treps[b] = 0x33;
                            break;
                        case 0x4:
                            treps[b] = 0x24;
                            break;
                        case 0x5:
                            treps[b] = 0x35;
                            break;
                    }
                }
            }
            return treps;
        }

        /// <summary>
        /// Determines the activity download period for the current VU
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        private void CalculateDateRange(byte[] data, out TimeReal activityStartDate, out TimeReal activityEndDate)
        {
            var tachoFile = new TachographFile(data);
            var vu = tachoFile.VehicleUnit;
            var period = (VUDownloadablePeriod)vu.GetDataModel("7631", RecordType.VuDownloadablePeriod, 0); // G2
            // GetDataModel returns null when the tag is absent, which moves the search on to the
            // next format.
            if (period == null)
            {
                period = (VUDownloadablePeriod)vu.GetDataModel("7621", RecordType.VuDownloadablePeriod, 0); // G1 (non consolidated)
            }
            if (period == null)
            {
                period = (VUDownloadablePeriod)vu.GetDataModel("7601", "VuDownloadablePeriod", 0); // G1 (consolidated)
            }
            if (period == null)
            {
                throw new TachographException("Unable to calculate activity download period");
            }
            // Activities picks the range. All uses the whole period, DateRange combines the
            // requested dates with the period bounds, SinceLast starts at the last download, and
            // any other value is a number of days back from the period end.
            switch (options.Activities)
            {
                case (byte)DownloadOptions.ActivitiesOptions.All:   // Entire downloadable period
                    activityStartDate = period.minDownloadableTime;
                    activityEndDate = period.maxDownloadableTime;
                    break;
                case (byte)DownloadOptions.ActivitiesOptions.DateRange:   // Date range
                    activityStartDate = TimeReal.Last(period.minDownloadableTime, options.StartDate);
                    activityEndDate = TimeReal.First(period.maxDownloadableTime, options.EndDate);
                    break;
                case (byte)DownloadOptions.ActivitiesOptions.SinceLast:   // From last download
                    TimeReal downloadingTime;
                    var lastdownload_g2 = (VUDownloadActivityData_G2)vu.GetDataModel("7631", RecordType.VuDownloadActivityData, 0);    // G2
                    if (lastdownload_g2 == null)
                    {
                        lastdownload_g2 = (VUDownloadActivityData_G2)vu.GetDataModel("7621", RecordType.VuDownloadActivityData, 0);    // G1 (non consolidated)
                    }
                    // The last-download record is looked up in the same tag order as the period,
                    // and if none is found the method throws.
                    if (lastdownload_g2 != null)
                    {
                        downloadingTime = lastdownload_g2.downloadingTime;
                    }
                    else
                    {
                        var lastdownload_g1c = (VUDownloadActivityData_G1)vu.GetDataModel("7601", "VuDownloadActivityData", 0);    // G1 (consolidated)
                        if (lastdownload_g1c != null)
                        {
                            downloadingTime = lastdownload_g1c.downloadingTime;
                        }
                        else
                        {
                            throw new TachographException("Unable to calculate activity download period");
                        }
                    }
                    activityStartDate = downloadingTime.Date;
                    activityEndDate = period.maxDownloadableTime;
                    break;
                default:
                    activityStartDate = period.minDownloadableTime;
                    activityEndDate = period.maxDownloadableTime;
                    // Reduce to specified period
                    activityStartDate = TimeReal.Last(activityStartDate, activityEndDate.AddDays(-options.Activities));
                    break;
            }
        }

        /// <summary>
        /// Takes the major number and the part up to the next dot as hundredths: "4.10.2" gives
        /// 4.10, "4.9" gives 4.09, and a string with no dot gives 0.
        /// </summary>
        private decimal ParseIntellicVersion(string version)
        {
            var index = version.IndexOf(".");
            if (index < 0)
            {
                return 0m;
            }
            var major = int.Parse(version.Substring(0, index));
            var end = version.IndexOf(".", index + 1);
            var minor = int.Parse(end < 0 ? version.Substring(index + 1) : version.Substring(index + 1, end - index - 1));
            return major + (decimal)minor / 100m;
        }

        private string BluetoothPIN()
        {
            var pin = Convert.ToInt32(Identity.SerialNumber);
            // Moves the lowest byte of the serial number into bits 8 to 15 and bits 16 to 23 into
            // the low byte, dropping everything else.
            pin = ((pin & 0x000000FF) << 8) + ((pin & 0x00FF0000) >> 16);
            // Subtraction binds tighter than XOR, so this is (0xFFFF - pin) ^ 0xAAAA. A serial of
            // 65536 gives pin 1, then 0xFFFE ^ 0xAAAA = 21844.
            pin = 0xFFFF - pin ^ 0xAAAA;
            // The value is at most 65535, so padding to five digits and keeping the four after the
            // first works for every input: "21844" becomes "1844".
            return String.Format("{0:d5}", (object)pin).Substring(1, 4);
        }
        #endregion
    }
}
