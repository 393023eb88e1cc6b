/*
 * Watches the device manager for connections and downloads tachograph files from each device it
 * adopts. On connection, a digitachoVU2 that has mass storage enabled has it switched off and is
 * rebooted, and the handler returns without adopting it; any other device becomes CurrentDevice
 * and is read at once. Reading downloads every EF or DDD entry that is neither hidden nor
 * read-only, raises a completion event for each file, then marks the file read-only. Progress
 * events from the current device are turned into display messages and read-progress events.
 * StartSourceDevice must be called before any of this happens, and StopSourceDevice undoes the
 * subscriptions.
 */
using Valvatec.DigitalTachograph.Entities;
using System;
using System.ComponentModel;
using System.Linq;
using Valnenix.digiDevice;
using Valnenix.digiDevice.Files;
using Valnenix.Files;

namespace Valvatec.SmartanalysisD.UploadClient.ValnenixDigiDevice
{
    public enum ConnectionState
    {
        Connected,
        Disconnected
    }

    public class ValnenixVehicleUnitReader : SourceDevice
    {
        /// <summary>
        /// Shared instance; the constructor is public, so other instances can still be created.
        /// </summary>
        public static readonly ValnenixVehicleUnitReader Singleton = new ValnenixVehicleUnitReader();

        /// <summary>
        /// Set by ReadFiles before its loop and read by the progress handler to show "file x of y".
        /// </summary>
        public int NumberOfFiles { get; private set; }
        public int CurrentFileNumber { get; private set; }

        public Device CurrentDevice { get; private set; }
        public DeviceConfiguration CurrentDeviceConfiguration { get; private set; }
        public ConnectionState ConnectionState { get; private set; }

        public bool ReadingFiles { get; private set; }
        /// <summary>
        /// When true, the progress handler shows a fixed moving-files message instead of the
        /// formatted per-file one.
        /// </summary>
        public bool BackingUpFiles { get; private set; }

        /// <summary>
        /// When true and no backup is running, the progress handler sends neither a message nor an
        /// event.
        /// </summary>
        public bool FirmwareUpdate { get; set; }

        public event DeviceLowFreeSpaceEventHandler DeviceLowFreeSpace;

        public string DeviceWatcherConnectedString { get; set; }
        public string DeviceWatcherInitalisingString { get; set; }
        /// <summary>
        /// Format string taking the current file number as {0}, the file count as {1} and the
        /// percentage as {2}.
        /// </summary>
        public string FileProgressString { get; set; }
        public string DeviceReadCompleteString { get; set; }
        public string DeviceErrorString { get; set; }

        public override DigitalFile Read()
        {
            return null;
        }

        public override DigitalFile ReadNoActivity()
        {
            return null;
        }

        public override bool ReadFile(ElementaryFile pAppFile)
        {
            return true;
        }

        public override bool StartSourceDevice()
        {
            // The flag is set before subscribing, so the method always returns true.
            mStarted = true;
            DeviceManager.Devices.DeviceConnected += Devices_DeviceConnected;
            DeviceManager.Devices.DeviceDisconnected += Devices_DeviceDisconnected;
            OnDeviceStarted(null);
            return mStarted;
        }

        public override void StopSourceDevice()
        {
            DeviceManager.Devices.DeviceConnected -= Devices_DeviceConnected;
            DeviceManager.Devices.DeviceDisconnected -= Devices_DeviceDisconnected;
            OnDeviceStopped(null);
            mStarted = false;
        }

        public ValnenixVehicleUnitReader()
        {
            ConnectionState = ConnectionState.Disconnected;
        }

        private void CurrentDevice_Progress(object sender, FileProgressEventArgs e)
        {
            // Turns the device's counters into a whole percentage, e.g. Value 512 of Maximum 2048
            // gives 0.25 * 100 = 25.
            var progress = Convert.ToInt32((e.Value / (double)e.Maximum) * 100);

            if(BackingUpFiles)
            {
                this.CurrentDevice.Message(1, 2, 19, 5, "Moving files to PC please wait....");
                OnFileReadProgress(new FileReadProgressEventArgs("", FileReadState.Reading, progress));
            }
            else if(!FirmwareUpdate) 
            {
                string message = string.Format(FileProgressString, CurrentFileNumber, NumberOfFiles, progress);
                this.CurrentDevice.Message(1, 2, 19, 5, message);
                OnFileReadProgress(new FileReadProgressEventArgs("", FileReadState.Reading, progress));
            }
        }


        private void Devices_DeviceDisconnected(object sender, DeviceConnectionEventArgs e)
        {
            // Without an adopted device there is no progress subscription to remove, so the event
            // is ignored.
            if (this.CurrentDevice is null)
                return;
            // Unsubscribes before clearing the reference, so the old device's progress cannot
            // reach a null CurrentDevice.
            CurrentDevice.Progress -= new FileProgressEventHandler(CurrentDevice_Progress);
            ConnectionState = ConnectionState.Disconnected;
            CurrentDevice = null;
            OnDeviceRemoved(null);
        }

        private void Devices_DeviceConnected(object sender, DeviceConnectionEventArgs e)
        {
            if (e.Device.Identity.DeviceType == Valnenix.digiDevice.DeviceTypes.digitachoVU2)
            {
                digivu2Configuration conf = (digivu2Configuration)e.Device.DeviceConfiguration;
                MassStorageControl massStorage = conf.MassStorageControl;
                // The configuration is changed on a copy, assigned back to the device, and then
                // the device is rebooted.
                if (massStorage.Enabled)
                {
                    massStorage.Enabled = false;
                    conf.MassStorageControl = massStorage;
                    e.Device.DeviceConfiguration = conf;
                    e.Device.Reboot();
                    return;
                }
            }
            // Kept after disconnection, so DeviceConfigurationGet keeps reading the last adopted
            // device's settings.
            CurrentDeviceConfiguration = e.Device.DeviceConfiguration;
            e.Device.Message(1, 2, 19, 5, string.IsNullOrEmpty(DeviceWatcherConnectedString) ? "" : DeviceWatcherConnectedString);
            ConnectionState = ConnectionState.Connected;
            CurrentDevice = e.Device;
            // Subscribes before ReadFiles so that downloads in the read loop update the display.
            CurrentDevice.Progress += new FileProgressEventHandler(CurrentDevice_Progress);
            OnDeviceInserted(null);
            // Runs synchronously inside the connection event, and any exception it rethrows goes
            // back to the event raiser.
            ReadFiles(e.Device);
        }

        private void ReadFiles(Device device)
        {
            ReadingFiles = true;

            try
            {
                // The query is lazy: Count() and the foreach each enumerate DirectoryList.
                var files = device.DirectoryList
                            .Where(x => (x.Type == Valnenix.digiDevice.Files.Types.EF || x.Type == Valnenix.digiDevice.Files.Types.DDD))
                            .Where(x => x.Status.HasFlag(Valnenix.digiDevice.Files.Status.Hidden) == false && x.Status.HasFlag(Valnenix.digiDevice.Files.Status.ReadOnly) == false);

                NumberOfFiles = files.Count();
                CurrentFileNumber = 0;
                foreach (var file in files)
                {
                    var digitalFile = new MasterFile();

                    switch (file.Type)
                    {
                        case Valnenix.digiDevice.Files.Types.EF:
                        case Valnenix.digiDevice.Files.Types.DDD:
                            // Incremented before the download, so progress messages show a 1-based
                            // file number.
                            CurrentFileNumber++;
                            digitalFile.SetMinAndMaxBytes(file.Length, file.Length);
                            digitalFile.Contents = device.DownloadFile(file);
                            var operatingFile = new TachographFile(digitalFile.Contents);
                            OnFileReadComplete(new FileReadCompleteEventArgs(digitalFile, operatingFile.GetFileName((DateTime)file.DownloadDate, 0)));

                            // Marking the file read-only makes the filter above skip it on later
                            // connections.
                            device.FileStatus(file.FileID, Valnenix.digiDevice.Files.Status.ReadOnly);

                            break;
                    }
                }

                // Reports the number of files actually read in this pass.
                OnDeviceReadComplete(new DeviceReadCompleteEventArgs(CurrentFileNumber));
                // Worked example: 50 free blocks gives 50 / 254.0 * 100 ≈ 19.7, which the cast
                // truncates to 19; that is below 25, so the event is raised.
                ulong freespace = (ulong)((device.FreeBlocks() / 254.0) * 100);
                if (freespace < 25)
                {
                    DeviceLowFreeSpace?.Invoke(this, freespace);
                }
                this.CurrentDevice.Message(1, 2, 19, 5, DeviceReadCompleteString);
            }
            catch (Exception)
            {
                ReadingFiles = false;

                throw;
            }
            finally
            {
                ReadingFiles = false;
            }
        }

        /// <summary>
        /// Requires an adopted device; CurrentDevice is null before a connection and after a
        /// disconnection.
        /// </summary>
        public void CheckDeviceFreeSpace()
        {
            ulong freespace = (ulong)((CurrentDevice.FreeBlocks() / 254.0) * 100);
            if (freespace < 25)
            {
                DeviceLowFreeSpace?.Invoke(this, freespace);
            }
        }

        /// <summary>
        /// Looks up a public property by exact name on the configuration's runtime type and returns
        /// default(T) when none exists. A value that is not a T makes the cast throw.
        /// </summary>
        public T DeviceConfigurationGet<T>(string settingName)
        {
            var propInfo = CurrentDeviceConfiguration.GetType().GetProperty(settingName);
            if (propInfo != null)
            {
                // Get the value of the property using GetValue.
                return (T)propInfo.GetValue(CurrentDeviceConfiguration, null);
            }
            return default;
        }
    }
}
