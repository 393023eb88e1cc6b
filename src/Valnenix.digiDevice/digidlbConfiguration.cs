/*
 * Maps an 8-byte configuration image to typed properties: flag bits in bytes 0 and 6, a two-byte
 * baud rate in bytes 4-5 and a CAN address in byte 7. No getter substitutes a default, so a blank
 * all-0xFF instance reads both flags as set, BaudRate as 65535 and CANAddress as 255.
 */
using System;
using Valnenix.System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;

namespace Valnenix.digiDevice
{
    [Serializable]
    public class digidlbConfiguration : DeviceConfiguration, IXmlSerializable
    {
        public Bit UseCANTachographSource
        {
            get
            {
                return (Bit)((data[0] & 0x10) == 0x10);
            }
            set
            {
                // Only bit 4 changes; the clear mask is 255 - 0x10 = 0xEF.
                data[0] = (bool)value ?
                    (byte)(data[0] | 0x10) :
                    (byte)(data[0] & 255 - 0x10);
            }
        }

        public ushort BaudRate
        {
            get
            {
                // Low byte first: 9600 is 0x2580, stored as data[4] = 0x80 and data[5] = 0x25, and
                // read back as 0x80 + 0x25 * 256 = 9600.
                return (ushort)(data[4] + data[5] * 256);
            }
            set
            {
                data[4] = (byte)(value & 0x00FF);
                data[5] = (byte)((value & 0xFF00) >> 8);
            }
        }

        public Bit WrappedCommand
        {
            get
            {
                return (Bit)((data[6] & 0x80) == 0x80);
            }
            set
            {
                data[6] = (bool)value ?
                    (byte)(data[6] | 0x80) :
                    (byte)(data[6] & 255 - 0x80);
            }
        }

        public byte CANAddress
        {
            get
            {
                return data[7];
            }
            set
            {
                data[7] = value;
            }
        }

        private digidlbConfiguration()
            : this(new byte[maxSize])
        {
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal digidlbConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 8;

        public XmlSchema GetSchema()
        {
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            data = ByteArray.FromHexString(reader.ReadElementContentAsString());
        }

        public void WriteXml(XmlWriter writer)
        {
            writer.WriteString(ByteArray.ToHexString(data));
        }
    }
}
