/*
 * Maps a 24-byte configuration image in the inherited buffer to typed properties: a
 * wrapped-command flag and a low-byte-first baud rate at the start, data-bundle settings in bytes
 * 4-6, a CAN address and two flag bits of byte 9, digital and analogue I/O controls in bytes 12-17
 * and a supply-voltage interval in bytes 22-23. Byte and word getters other than BaudRate return a
 * default for an all-ones value. Control objects are built lazily over the same buffer and cached
 * until replaced, and the image moves to and from XML as a hex string.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class digidlsConfiguration : DeviceConfiguration, IXmlSerializable
    {
        public Bit WrappedCommand
        {
            get
            {
                return (Bit)((data[0] & 0x01) == 0x01);
            }
            set
            {
                // Bit 0 of byte 0; clearing ANDs with 255 - 0x01 = 0xFE.
                data[0] = (bool)value ?
                    (byte)(data[0] | 0x01) :
                    (byte)(data[0] & 255 - 0x01);
            }
        }

        public ushort BaudRate
        {
            get
            {
                // Bytes 2-3, low byte first: stored 0x00 and 0x4B read as 0x4B00 = 19200. No unset
                // mapping, so a blank buffer reads 65535.
                return (ushort)(data[2] + data[3] * 256);
            }
            set
            {
                data[2] = (byte)(value & 0x00FF);
                data[3] = (byte)((value & 0xFF00) >> 8);
            }
        }

        private digidlsConfiguration()
            : this(new byte[maxSize])
        {
            // Fills the new image with 0xFF so defaulted getters report their defaults.
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal digidlsConfiguration(byte[] data) : base(data)
        {
        }

        private static int maxSize = 24;

        private DataBundleControlS dataControl = null;

        public DataBundleControlS DataBundleControl
        {
            get
            {
                if (dataControl == null)
                {
                    dataControl = new DataBundleControlS(ref data);
                }
                return dataControl;
            }
            set
            {
                dataControl = null;

                // Takes bytes 4-5 from the same offsets of the source control's buffer, which must
                // be at least 6 bytes long.
                Array.Copy(value.ToBytes(), 4, data, 4, 2);
            }
        }

        public byte DataBundleDelay
        {
            get
            {
                // 0xFF reads as 6.
                if (data[6] == 255) return 6;

                return data[6];
            }
            set
            {
                data[6] = value;
            }
        }

        public byte CANAddress
        {
            get
            {
                // 0xFF reads as address 250; writing 255 reads back as 250.
                if (data[8] == 255) return 250;

                return data[8];
            }
            set
            {
                data[8] = value;
            }
        }

        /// <summary>
        /// Byte 9 is shared: CANTerminator owns bit 7 (0x80) and UseCANTachographSource bit 5
        /// (0x20). Each setter changes only its own bit, so they can be set in any order. Neither
        /// has an unset mapping, so a blank buffer reads both as set.
        /// </summary>
        public Bit CANTerminator
        {
            get
            {
                return (Bit)((data[9] & 0x080) == 0x080);
            }
            set
            {
                data[9] = (bool)value ?
                    (byte)(data[9] | 0x080) :
                    (byte)(data[9] & 255 - 0x080);
            }
        }

        public Bit UseCANTachographSource
        {
            get
            {
                return (Bit)((data[9] & 0x020) == 0x020);
            }
            set
            {
                data[9] = (bool)value ?
                    (byte)(data[9] | 0x020) :
                    (byte)(data[9] & 255 - 0x020);
            }
        }

        private DigitalInputControlS digitalInputControl = null;

        public DigitalInputControlS DigitalInputControl
        {
            get
            {
                if (digitalInputControl == null)
                {
                    digitalInputControl = new DigitalInputControlS(ref data);
                }
                return digitalInputControl;
            }
            set
            {
                digitalInputControl = null;

                // Takes bytes 12-14 from the source control's buffer, which must be at least 15
                // bytes long.
                Array.Copy(value.ToBytes(), 12, data, 12, 3);
            }
        }

        private DigitalOutputControl digitalOutputControl = null;

        public DigitalOutputControl DigitalOutputControl
        {
            get
            {
                if (digitalOutputControl == null)
                {
                    digitalOutputControl = new DigitalOutputControl(ref data);
                }
                return digitalOutputControl;
            }
            set
            {
                digitalOutputControl = null;

                // Only byte 15 comes from the source control.
                Array.Copy(value.ToBytes(), 15, data, 15, 1);
            }
        }

        private AnalogueInputControlS analogueInputControl = null;

        public AnalogueInputControlS AnalogueInputControl
        {
            get
            {
                if (analogueInputControl == null)
                {
                    analogueInputControl = new AnalogueInputControlS(ref data);
                }
                return analogueInputControl;
            }
            set
            {
                analogueInputControl = null;

                // Takes bytes 16-17 from the source control's buffer.
                Array.Copy(value.ToBytes(), 16, data, 16, 2);
            }
        }

        public ushort SupplyVoltageInterval
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 22);

                // 0xFFFF reads as 60.
                if (value == 65535) return 60;

                return value;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 22, 2);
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
