/*
 * Turns device type and manufacturer code values into display text, and holds a card reader's
 * serial number, build date, device type and module byte, read lazily through a refresh delegate.
 * The first getter or setter that finds refreshRequired set calls Refresh. Refresh clears the
 * flag, reads one data block, parses the serial and build date, derives the device type from the
 * serial's leading digits and takes the module byte from offset 30. ToBytes writes the serial and
 * build date back into the same 30-byte layout.
 */
using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Расширение для енума DeviceTypes
    /// </summary>
    public static class DeviceTypesExtension
    {
        /// <summary>
        /// Вернуть человеку читаемое описание значения енума DeviceTypes
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        public static string ToDescription(this DeviceTypes d)
        {
            // Several device types share one name, e.g. digicard2 and digicard4 both give
            // "digicard"; any type not listed falls back to its enum name.
            switch (d)
            {
                case DeviceTypes.digidl:
                    return "digiDL";
                case DeviceTypes.digidleex:
                    return "digiDL-E/EX";
                case DeviceTypes.digivu2:
                    return "digivu";
                case DeviceTypes.digifobpro2:
                case DeviceTypes.digifobpro3:
                    return "digifobpro";
                case DeviceTypes.digicard2:
                case DeviceTypes.digicard4:
                    return "digicard";
                case DeviceTypes.digipostpro2:
                    return "digipostpro";
                case DeviceTypes.digidlb:
                    return "digiDL-B/BT/S";
                case DeviceTypes.digidlh:
                    return "digiDL-H";
                case DeviceTypes.digidls:
                    return "digiDL-S";
                case DeviceTypes.digiblu2:
                    return "digiblu";
                default:
                    return d.ToString();
            }
        }
    }
    /// <summary>
    /// Расширение для енума ManufacturerCode
    /// </summary>
    public static class ManufacturerCodeExtension
    {
        /// <summary>
        /// Вернуть человеку читаемое описание значения енума ManufacturerCode
        /// </summary>
        /// <param name="m"></param>
        /// <returns></returns>
        public static string ToDescription(this ManufacturerCode m)
        {
            // The code is formatted as two uppercase hex digits, so a value of 0x1A looks up the
            // resource "ManufacturerCode1A"; when that resource is missing or empty the bare "1A"
            // is returned.
            var hexValue = $"{(byte)m:X2}";
            var res = Properties.Resources.ResourceManager.GetString("ManufacturerCode" + hexValue);
            return string.IsNullOrEmpty(res) ? hexValue : res;
        }
    }

    /// <summary>
    /// Represents the identity of a CardReader.
    /// </summary>
    public class CardReaderIdentity
    {
        private CardReaderIdentityRefresh refresh = null;
        private string serialNumber = null;
        private DeviceTypes deviceType;
        private byte moduleID = 0;
        private bool refreshRequired = true;
        private TimeReal buildDate = TimeReal.MinValue;

        /// <summary>
        /// A null serial throws at the Length check. An eight-character HID serial is used as
        /// given, but because refreshRequired still starts true, assigning SerialNumber runs
        /// Refresh through the setter, and the HID serial then replaces the serial Refresh read.
        /// refreshNeeded only decides whether Refresh is called again afterwards; any other length
        /// leads to that explicit call.
        /// </summary>
        internal CardReaderIdentity(string hidSerialNumber, CardReaderIdentityRefresh refresh)
        {
            this.refresh = refresh;

            bool refreshNeeded = true;
            if (hidSerialNumber.Length == 8)
            {
                foreach (char c in hidSerialNumber)
                    if (!char.IsDigit(c))
                        break;

                SerialNumber = hidSerialNumber;
                refreshNeeded = false;
            }

            if (refreshNeeded)
                Refresh();
        }

        /// <summary>
        /// Without a refresh delegate, refreshRequired is cleared so no getter ever calls Refresh;
        /// the serial stays null, the module byte 0 and the type Unsupported.
        /// </summary>
        internal CardReaderIdentity()
        {
            refreshRequired = false;
            this.DeviceType = DeviceTypes.Unsupported;
        }

        /// <summary>
        /// Serial number of this device
        /// </summary>
        public string SerialNumber
        {
            get
            {
                return serialNumber;
            }
            set
            {
                if (refreshRequired)
                    Refresh();

                serialNumber = value;
            }
        }

        /// <summary>
        /// Build date of this device
        /// </summary>
        public TimeReal BuildDate
        {
            get
            {
                if (refreshRequired)
                    Refresh();

                return buildDate;
            }
            set
            {
                if (refreshRequired)
                    Refresh();

                buildDate = value;
            }
        }

        /// <summary>
        /// The DeviceType of this device
        /// </summary>
        public DeviceTypes DeviceType
        {
            get
            {
                if (refreshRequired)
                    Refresh();

                return deviceType;
            }
            // Any numeric value not declared in DeviceTypes, such as a two-digit prefix with no
            // matching member, is stored as Unsupported.
            private set
            {
                if (Enum.IsDefined(typeof(DeviceTypes), value))
                    deviceType = value;
                else
                    deviceType = DeviceTypes.Unsupported;
            }
        }

        /// <summary>
        /// Taken from byte 30 of the refresh data; 0 when the block is 30 bytes or shorter.
        /// </summary>
        public byte ModuleID
        {
            get
            {
                if (refreshRequired)
                    Refresh();

                return moduleID;
            }
        }

        public ConnectivityTypes Connectivity
        {
            get
            {
                // Only module 0x05 maps to WiFi; every other value, including 0, gives
                // Unsupported.
                switch (ModuleID)
                {
                    case 0x05:
                        return ConnectivityTypes.WiFi;
                    default:
                        return ConnectivityTypes.Unsupported;
                }
            }
        }

        /// <summary>
        /// The serial goes at offset 0 and the build date at offset 26 of a 30-byte buffer; the
        /// module byte is not written, so ModuleID does not survive a round trip through these
        /// bytes.
        /// </summary>
        public byte[] ToBytes()
        {
            var result = new ByteArray(30);

            result.SetRange(0, ByteArray.FromIA5String(this.SerialNumber));
            result.SetRange(26, ByteArray.FromTimeReal(this.BuildDate));

            return result.ToBytes();
        }

        private void Refresh()
        {
            // Cleared before the setters below run, because they check the flag themselves and
            // would otherwise call Refresh again.
            refreshRequired = false;
            var data = refresh();

            this.SerialNumber = ByteArray.ToIA5String(data, 0, 26);
            this.BuildDate = ByteArray.ToTimeReal(data, 26);

            this.DeviceType = DeviceTypes.Unsupported;
            if (!string.IsNullOrEmpty(this.SerialNumber))
            {
                int dt;

                // A seven-character serial takes its type from the first digit and an
                // eight-character one from the first two, e.g. "12345678" gives 12; other lengths
                // or a non-numeric prefix leave Unsupported.
                switch (this.SerialNumber.Length)
                {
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

            if (data.Length > 30)
                moduleID = data[30];
            else
                moduleID = 0x00;
        }
    }
}
