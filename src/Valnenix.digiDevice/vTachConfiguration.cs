/*
 * Maps a 20-byte configuration image in the inherited buffer to typed properties: a modem flag,
 * sleep mode, data-bundle control and delay, vehicle data source and GPS interval at fixed
 * offsets. A blank instance is all 0xFF. SleepMode, DataBundleDelay and VehicleDataSource turn
 * 0xFF into a default, while GPSInterval instead turns 0 into 0xFF. The image goes to and from XML
 * as one hex string.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class vTachConfiguration : DeviceConfiguration, IXmlSerializable
    {
        private vTachConfiguration()
            : this(new byte[maxSize])
        {
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal vTachConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 20;

        public Bit EnableModem
        {
            get
            {
                // Bit 6 of byte 0 with no unset mapping, so a blank buffer reads as enabled.
                return (Bit)((data[0] & 0x40) == 0x40);
            }
            set
            {
                data[0] = (bool)value ?
                    (byte)(data[0] | 0x40) :
                    (byte)(data[0] & 255 - 0x40);
            }
        }

        public vTachSleepModes SleepMode
        {
            get
            {
                // 0xFF reads as Off, but the setter writes the enum value as is, so setting Off
                // stores Off's own number rather than 0xFF.
                if (data[3] == 255) return vTachSleepModes.Off;

                return (vTachSleepModes)data[3];
            }
            set
            {
                data[3] = (byte)value;
            }
        }

        private DataBundleControlvTach dataControl = null;

        public DataBundleControlvTach DataBundleControl
        {
            get
            {
                if (dataControl == null)
                {
                    dataControl = new DataBundleControlvTach(ref data);
                }
                return dataControl;
            }
            set
            {
                dataControl = null;

                // Takes bytes 4-5 from the same offsets of the source control's buffer.
                Array.Copy(value.ToBytes(), 4, data, 4, 2);
            }
        }

        public byte DataBundleDelay
        {
            get
            {
                if (data[6] == 255) return 6;

                return data[6];
            }
            set
            {
                data[6] = value;
            }
        }

        public int VehicleDataSource
        {
            get
            {
                // 0xFF reads as 1, so writing 255 reads back as 1.
                if (data[8] == 255) return 1;

                return data[8];
            }
            set
            {
                // The int is narrowed to one byte, so only 0-255 can be stored.
                data[8] = (byte)value;
            }
        }

        public byte GPSInterval
        {
            get
            {
                // The reverse of the other fields: 0 reads as 0xFF, and 0xFF is returned as
                // stored, so a blank buffer and a stored zero both read 255.
                if (data[12] == 0) return 0xFF;

                return data[12];
            }
            set
            {
                data[12] = value;
            }
        }

        public XmlSchema GetSchema()
        {
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            // Replaces data with the decoded bytes without checking the length against maxSize.
            data = ByteArray.FromHexString(reader.ReadElementContentAsString());
        }

        public void WriteXml(XmlWriter writer)
        {
            writer.WriteString(ByteArray.ToHexString(data));
        }
    }
}
