/*
 * Presents a 23-byte device settings array as typed properties and round-trips it through XML as
 * one hex string. Most properties read and write single bytes, bit fields or little-endian word
 * pairs in the shared data array. On read, erased values such as 0xFF map to defaults. Three
 * grouped settings are wrapped in helper objects built lazily over the same array. Their setters
 * drop the cached wrapper and copy only the bytes that group owns.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// 23-byte settings block.
    /// </summary>
    public class FMSGPSModConfiguration : DeviceConfiguration, IXmlSerializable
    {
        /// <summary>
        /// Starts from an array of 0xFF bytes, so getters that treat 0xFF or 0xFFFF as unset return
        /// their defaults.
        /// </summary>
        private FMSGPSModConfiguration()
            : this(new byte[maxSize])
        {
            // Indices 0-22 exist, covering every offset the getters and setters use.
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal FMSGPSModConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 23;

        private FeatureControlFMSGPSMod featureControl = null;

        public FeatureControlFMSGPSMod FeatureControl
        {
            get
            {
                if (featureControl == null)
                {
                    // Built once and cached, so later reads return the same object until the
                    // setter clears it.
                    featureControl = new FeatureControlFMSGPSMod(ref data);
                }
                return featureControl;
            }
            set
            {
                featureControl = null;

                // Only byte 0 is taken from the supplied object; the cleared cache makes the next
                // get wrap the updated array.
                Array.Copy(value.ToBytes(), 0, data, 0, 1);
            }
        }

        private DataBundleControlFMSGPSMod dataControl = null;

        public DataBundleControlFMSGPSMod DataBundleControl
        {
            get
            {
                if (dataControl == null)
                {
                    dataControl = new DataBundleControlFMSGPSMod(ref data);
                }
                return dataControl;
            }
            set
            {
                dataControl = null;

                // Copies only offsets 4-5 from the supplied object's bytes and leaves every other
                // byte untouched.
                Array.Copy(value.ToBytes(), 4, data, 4, 2);
            }
        }

        public Bit CANTerminator
        {
            get
            {
                return (Bit)((data[9] & 0x80) == 0x80);
            }
            set
            {
                // Subtraction binds tighter than &, so the mask is 0x7F, which clears bit 7 and
                // keeps bits 0-6.
                data[9] = (bool)value ?
                    (byte)(data[9] | 0x80) :
                    (byte)(data[9] & 255 - 0x80);
            }
        }

        public byte BaudRate
        {
            get
            {
                // Both 0 and 0xFF fall back to 1.
                if (data[10] == 0 || data[10] == 0xFF) return 1;

                return data[10];
            }
            set
            {
                data[10] = value;
            }
        }

        public byte DataBundleDelay
        {
            get
            {
                // Only 255 maps to the default 6; unlike BaudRate, a stored 0 is returned as 0.
                if (data[6] == 255) return 6;

                return data[6];
            }
            set
            {
                data[6] = value;
            }
        }

        public byte GPSInterval
        {
            get
            {
                // This is the reverse of the usual pattern: 0 reads as 0xFF, while 0xFF is
                // returned unchanged.
                if (data[12] == 0) return 0xFF;

                return data[12];
            }
            set
            {
                data[12] = value;
            }
        }

        public byte InJourneyPollInterval
        {
            get
            {
                // Uses the low 6 bits of byte 16; 63 (all set) means the default of 6. The setter
                // keeps bits 7-6 and masks the value to 6 bits, so 70 stores 6.
                if ((data[16] & 63) == 63) return 6;

                return (byte)(data[16] & 63);
            }
            set
            {
                data[16] = (byte)((data[16] & 192) | (value & 63));
            }
        }

        private IdleTimesFMSGPSMod idleTimes = null;

        public IdleTimesFMSGPSMod IdleTimes
        {
            get
            {
                if (idleTimes == null)
                {
                    idleTimes = new IdleTimesFMSGPSMod(ref data);
                }
                return idleTimes;
            }
            set
            {
                idleTimes = null;

                Array.Copy(value.ToBytes(), 17, data, 17, 1);
            }
        }

        public byte HighEngineLoadThreshold
        {
            get
            {
                // 0xFF reads as 90; any other byte, including 0, is returned as stored.
                if (data[18] == 0xFF) return 90;

                return data[18];
            }
            set
            {
                data[18] = value;
            }
        }

        public decimal HeavyBrakingThreshold
        {
            get
            {
                // Reads the little-endian pair at offsets 19-20, an odd offset and not
                // word-aligned. The acceleration threshold follows at 21-22.
                var value = ByteArray.ToLittleEndianUInt16(data, 19);

                if (value == 65535) return 1.5M;

                // Raw units are 1/92.16, snapped to the nearest 0.25. For example, raw 138 gives
                // 1.4974, which times 4 is 5.99, rounds to 6 and yields 1.5.
                return Math.Round(value / 92.16M * 4, MidpointRounding.AwayFromZero) / 4;
            }
            set
            {
                // Scales by 92.16 and rounds half away from zero, so 1.5 stores 138. A scaled
                // result above 65535, as from 712, makes the decimal-to-ushort cast throw
                // OverflowException. 711.1 scales to 65535, which reads back as the 1.5 default.
                Array.Copy(ByteArray.FromLittleEndianUInt16((ushort)Math.Round(value * 92.16M, 0, MidpointRounding.AwayFromZero)), 0, data, 19, 2);
            }
        }

        public decimal HeavyAccelerationThreshold
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 21);

                if (value == 65535) return 1.5M;

                return Math.Round(value / 92.16M * 4, MidpointRounding.AwayFromZero) / 4;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16((ushort)Math.Round(value * 92.16M, 0, MidpointRounding.AwayFromZero)), 0, data, 21, 2);
            }
        }
        
        public XmlSchema GetSchema()
        {
            // Returning null follows the IXmlSerializable convention.
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            // Replaces the whole array with the bytes decoded from the element's hex text, and
            // leaves the reader past the element.
            data = ByteArray.FromHexString(reader.ReadElementContentAsString());
        }

        public void WriteXml(XmlWriter writer)
        {
            // Writes only the hex text; the enclosing element is written by the caller.
            writer.WriteString(ByteArray.ToHexString(data));
        }
    }
}
