// Stand-in for ObveRix.Utilities.DeviceInterfaceSearcher: serial interfaces are the links in
// /dev/serial/by-id named "<enumerator>-<device description>", e.g. BTHENUM-DIGIBLU_1234, or those of the
// folder named in the environment variable DIGIDEVICE_SERIAL_FOLDER (links that socat makes, for one).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace ObveRix.Utilities
{
    public class DeviceInterfacePath
    {
        public string DeviceDescription { get; set; }
        public string PortName { get; set; }
    }

    public class DeviceInterfaceCollection : IEnumerable<DeviceInterfacePath>
    {
        private readonly List<DeviceInterfacePath> paths = new List<DeviceInterfacePath>();

        internal void Add(DeviceInterfacePath path) { paths.Add(path); }
        public IEnumerator<DeviceInterfacePath> GetEnumerator() { return paths.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class DeviceInterfaceSearcher
    {
        public const string FolderVariable = "DIGIDEVICE_SERIAL_FOLDER";
        private const string SystemFolder = "/dev/serial/by-id";
        private readonly string enumerator;

        /// <param name="description">Class description of the interfaces; every link in the folder is a serial port.</param>
        /// <param name="enumerator">Bus enumerator, the link name's prefix.</param>
        public DeviceInterfaceSearcher(string description, string enumerator)
        {
            this.enumerator = enumerator;
        }

        internal static string Folder
        {
            get { return Environment.GetEnvironmentVariable(FolderVariable) ?? SystemFolder; }
        }

        public DeviceInterfaceCollection Get()
        {
            var result = new DeviceInterfaceCollection();
            if (Directory.Exists(Folder))
                foreach (string link in Directory.GetFileSystemEntries(Folder))
                {
                    string name = Path.GetFileName(link);
                    if (name.StartsWith(enumerator + "-", StringComparison.OrdinalIgnoreCase))
                        result.Add(new DeviceInterfacePath { DeviceDescription = name.Substring(enumerator.Length + 1), PortName = link });
                }
            return result;
        }
    }
}
