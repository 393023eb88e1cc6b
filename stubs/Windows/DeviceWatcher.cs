// Stand-in for the WinRT device enumeration (Windows.Devices.Enumeration, Windows.Foundation): this
// machine has no Bluetooth LE radio, so a watcher runs and finds no association endpoint.
using System.Collections.Generic;

namespace Windows.Foundation
{
    public delegate void TypedEventHandler<TSender, TResult>(TSender sender, TResult args);
}

namespace Windows.Devices.Enumeration
{
    using Windows.Foundation;

    public enum DeviceInformationKind
    {
        Unknown = 0,
        AssociationEndpoint = 5
    }

    public enum DeviceWatcherStatus
    {
        Created = 0,
        Started = 1,
        Stopped = 5
    }

    public class DeviceInformation
    {
        public string Id { get; internal set; }
        public string Name { get; internal set; }

        public static DeviceWatcher CreateWatcher(string aqsFilter, IEnumerable<string> additionalProperties, DeviceInformationKind kind)
        {
            return new DeviceWatcher();
        }
    }

    public class DeviceInformationUpdate
    {
        public string Id { get; internal set; }
    }

    public class DeviceWatcher
    {
        internal DeviceWatcher()
        {
        }

        public DeviceWatcherStatus Status { get; private set; }

        public event TypedEventHandler<DeviceWatcher, DeviceInformation> Added;
        public event TypedEventHandler<DeviceWatcher, DeviceInformationUpdate> Removed;
        public event TypedEventHandler<DeviceWatcher, DeviceInformationUpdate> Updated;

        /// <summary>
        /// Start and Stop only set Status, and Added is never raised, unlike WinRT, where a started
        /// watcher raises Added for each matching device it finds.
        /// </summary>
        public void Start() { Status = DeviceWatcherStatus.Started; }
        public void Stop() { Status = DeviceWatcherStatus.Stopped; }
    }
}
