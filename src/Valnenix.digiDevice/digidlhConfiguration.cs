/*
 * Maps a 24-byte configuration image in the inherited data buffer to typed properties at fixed
 * offsets: feature and data-bundle controls, access point channel, CAN address and terminator bit,
 * digital and analogue I/O controls and three two-byte intervals. Byte and ushort getters return a
 * default when the stored byte is 0xFF or the word is 0xFFFF, so a blank all-0xFF instance reports
 * defaults. Control objects are created on first read over the same buffer and cached; assigning
 * one copies its bytes into data at the same offsets and drops the cache. ReadXml and WriteXml
 * move the whole image as one hex string.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    public class digidlhConfiguration : DeviceConfiguration, IXmlSerializable
    {
        private digidlhConfiguration()
            : this(new byte[maxSize])
        {
            // Fills the new image with 0xFF so every defaulted getter reports its default.
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal digidlhConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 24;

        private FeatureControlH featureControl = null;

        public FeatureControlH FeatureControl
        {
            get
            {
                if (featureControl == null)
                {
                    // Built over the current buffer on first read and cached, so edits through it
                    // write into data.
                    featureControl = new FeatureControlH(ref data);
                }
                return featureControl;
            }
            set
            {
                featureControl = null;

                // Copies only byte 0 from the source control's buffer.
                Array.Copy(value.ToBytes(), 0, data, 0, 1);
            }
        }

        public byte AccessPointChannel
        {
            get
            {
                // 0xFF reads as channel 1; writing 255 also reads back as 1.
                if (data[3] == 0xFF) return 1;

                return data[3];
            }
            set
            {
                data[3] = value;
            }
        }

        private DataBundleControlH dataControl = null;

        public DataBundleControlH DataBundleControl
        {
            get
            {
                if (dataControl == null)
                {
                    dataControl = new DataBundleControlH(ref data);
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
                // 0xFF reads as address 249.
                if (data[8] == 255) return 249;

                return data[8];
            }
            set
            {
                data[8] = value;
            }
        }

        public Bit CANTerminator
        {
            get
            {
                // Bit 7 of byte 9 has no unset mapping, so a blank buffer reads as set; the setter
                // leaves bits 0-6 alone.
                return (Bit)((data[9] & 0x080) == 0x080);
            }
            set
            {
                data[9] = (bool)value ?
                    (byte)(data[9] | 0x080) :
                    (byte)(data[9] & 255 - 0x080);
            }
        }

        private DigitalInputControl digitalInputControl = null;

        public DigitalInputControl DigitalInputControl
        {
            get
            {
                if (digitalInputControl == null)
                {
                    digitalInputControl = new DigitalInputControl(ref data);
                }
                return digitalInputControl;
            }
            set
            {
                digitalInputControl = null;

                // Takes bytes 12-14 from the same offsets of the source control's buffer, which
                // must be at least 15 bytes long.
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

        private AnalogueInputControl analogueInputControl = null;

        public AnalogueInputControl AnalogueInputControl
        {
            get
            {
                if (analogueInputControl == null)
                {
                    analogueInputControl = new AnalogueInputControl(ref data);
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

        public ushort Analogue0Interval
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 18);

                // 0xFFFF reads as 60, so writing 65535 reads back as 60.
                if (value == 65535) return 60;

                return value;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 18, 2);
            }
        }

        public ushort Analogue1Interval
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 20);

                if (value == 65535) return 60;

                return value;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 20, 2);
            }
        }

        public ushort SupplyVoltageInterval
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 22);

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
            // Replaces data with the decoded bytes; the length is not checked against maxSize, and
            // a shorter image makes getters at higher offsets throw IndexOutOfRangeException.
            data = ByteArray.FromHexString(reader.ReadElementContentAsString());
        }

        public void WriteXml(XmlWriter writer)
        {
            // Writes the whole buffer as hex text inside the current element.
            writer.WriteString(ByteArray.ToHexString(data));
        }
    }
}
