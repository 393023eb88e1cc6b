/*
 * Holds a device's serial number, build date, derived device type and the module and daughter
 * bytes that follow them in the identity block. One constructor reads the serial and build date
 * through a refresh delegate and leaves both extra bytes unset. The first read of ModuleID or
 * DaughterID then runs Refresh, which waits 500 ms, reads the block again and fills both. The
 * other constructor parses a byte array supplied by the caller and fills everything at once, and
 * ToBytes writes the serial and build date back into 30 bytes.
 */
using System;
using System.Threading;
using System.Net.NetworkInformation;
using System.Reflection;
using ObveRix.Utilities;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class DeviceIdentity
    {
        private DeviceIdentityRefresh refresh = null;
        private DeviceTypes deviceType;
        private byte? moduleID = null;
        /// <summary>
        /// Null means not yet read; both are set together, so one Refresh serves both properties.
        /// </summary>
        private byte? daughterID = null;

        internal DeviceIdentity(DeviceIdentityRefresh refresh)
        {
            this.refresh = refresh;

            // The serial occupies the first 26 bytes and the build date starts at offset 26.
            var data = refresh();

            this.SerialNumber = ByteArray.ToIA5String(data, 0, 26);

            this.DeviceType = DeviceTypes.Unsupported;
            if (!string.IsNullOrEmpty(this.SerialNumber))
            {
                int dt;

                // Example: "3123456" gives type 3 and "12345678" gives 12; a non-numeric prefix or
                // any other length leaves Unsupported, and the setter also turns undeclared
                // numbers into Unsupported.
                switch (this.SerialNumber.Length)
                {
                    /* 8-digit serials start with a 2-digit device type,
                       7-digit serials start with a 1-digit device type */
                    case 7:
                        if (int.TryParse(this.SerialNumber.Substring(0, 1), out dt))
                            this.DeviceType = (DeviceTypes)dt;
                        break;

                    case 8:
                        if (int.TryParse(this.SerialNumber.Substring(0, 2), out dt))
                            this.DeviceType = (DeviceTypes)dt;
                        break;
                }
            }

            this.BuildDate = ByteArray.ToTimeReal(data, 26);
        }

        /// <summary>
        /// No refresh delegate is kept here, so both extra bytes are filled now; a block of 30
        /// bytes or fewer gives 0 for both, and one of exactly 31 bytes gives 0 only for
        /// DaughterID.
        /// </summary>
        internal DeviceIdentity(byte[] data)
        {
            this.SerialNumber = ByteArray.ToIA5String(data, 0, 26);

            this.DeviceType = DeviceTypes.Unsupported;
            if (!string.IsNullOrEmpty(this.SerialNumber))
            {
                int dt;

                switch (this.SerialNumber.Length)
                {
                    /* 8-digit serials start with a 2-digit device type,
                       7-digit serials start with a 1-digit device type */
                    case 7:
                        if (int.TryParse(this.SerialNumber.Substring(0, 1), out dt))
                            this.DeviceType = (DeviceTypes)dt;
                        break;

                    case 8:
                        if (int.TryParse(this.SerialNumber.Substring(0, 2), out dt))
                            this.DeviceType = (DeviceTypes)dt;
                        break;
                }
            }

            this.BuildDate = ByteArray.ToTimeReal(data, 26);

            if (data.Length > 30)
                moduleID = data[30];
            else
                moduleID = 0x00;

            if (data.Length > 31)
                daughterID = data[31];
            else
                daughterID = 0x00;
        }

        /// <summary>
        /// Serial number of this device
        /// </summary>
        public string SerialNumber { get; set; }

        /// <summary>
        /// Build date of this device
        /// </summary>
        public TimeReal BuildDate { get; set; }

        /// <summary>
        /// The DeviceType of this device
        /// </summary>
        public DeviceTypes DeviceType
        {
            get
            {
                return deviceType;
            }
            // Undeclared values are stored as Unsupported instead of as raw numbers.
            set
            {
                if (Enum.IsDefined(typeof(DeviceTypes), value))
                    deviceType = value;
                else
                    deviceType = DeviceTypes.Unsupported;
            }
        }

        public ConnectivityTypes Connectivity
        {
            get
            {
                // On an identity built from the delegate, reading this may trigger Refresh and its
                // 500 ms pause. Module 0x10 means Serial; any value not listed, including 0, is
                // Unsupported.
                switch (this.ModuleID)
                {
                    case 0x01:
                    case 0x02:
                    case 0x04:
                        return ConnectivityTypes.Modem;
                    case 0x03:
                        return ConnectivityTypes.Network;
                    case 0x05:
                    case 0x06:
                        return ConnectivityTypes.WiFi;
                    case 0x10:
                        return ConnectivityTypes.Serial;
                    default:
                        return ConnectivityTypes.Unsupported;
                }
            }
        }

        public byte ModuleID
        {
            get
            {
                // Only the first read after construction from the delegate calls Refresh; once
                // set, the value is not read from the device again.
                if (!moduleID.HasValue)
                    Refresh();

                return moduleID.Value;
            }
        }

        public byte DaughterID
        {
            get
            {
                if (!daughterID.HasValue)
                    Refresh();

                return daughterID.Value;
            }
        }

        /// <summary>
        /// Refresh the DeviceIdentity object to retrieve the latest information on this device.
        /// </summary>
        private void Refresh()
        {
            // A fixed half-second pause comes before the second read of the block.
            Thread.Sleep(500);

            var data = refresh();

            if (data.Length > 30)
                moduleID = data[30];
            else
                moduleID = 0x00;

            if (data.Length > 31)
                daughterID = data[31];
            else
                daughterID = 0x00;
        }

        /// <summary>
        /// ModuleID and DaughterID are not written, so they come back as 0 when these 30 bytes are
        /// parsed again.
        /// </summary>
        public byte[] ToBytes()
        {
            var result = new ByteArray(30);

            result.SetRange(0, ByteArray.FromIA5String(this.SerialNumber));
            result.SetRange(26, ByteArray.FromTimeReal(this.BuildDate));

            return result.ToBytes();
        }
    }
}
