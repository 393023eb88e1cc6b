/*
 * Gives typed access to a 104-byte device configuration image held in the inherited data buffer,
 * each property reading or writing fixed byte offsets. Most scalar getters treat 0xFF, or 0xFFFF
 * for two-byte fields, as unset and return a built-in default, and a blank instance is all 0xFF,
 * so it reports those defaults. Grouped settings come through control objects built lazily over
 * the same buffer and cached; assigning one copies its bytes in at the matching offset and drops
 * the cache, so the next read rebuilds it. The whole image round-trips through XML as one hex
 * string.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    [Serializable]
    public class digiDLeexConfiguration : DeviceConfiguration, IXmlSerializable
    {
        /// <summary>
        /// Builds a blank image of maxSize bytes with every byte set to 0xFF, the value many
        /// getters treat as unset.
        /// </summary>
        private digiDLeexConfiguration()
            : this(new byte[maxSize])
        {
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal digiDLeexConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 104;

        private FeatureControlEX featureControl = null;

        public FeatureControlEX FeatureControl
        {
            get
            {
                // Created on first read over the current buffer and reused afterwards, so changes
                // made through the returned object land in data directly.
                if (featureControl == null)
                {
                    featureControl = new FeatureControlEX(ref data);
                }
                return featureControl;
            }
            set
            {
                // Dropping the cached control makes the next get build a fresh one over data.
                featureControl = null;

                // ToBytes returns the control's whole buffer, so bytes 0-1 are taken from the same
                // offsets; a null value throws when ToBytes is called.
                Array.Copy(value.ToBytes(), 0, data, 0, 2);
            }
        }

        public ClockSource ClockSource
        {
            get
            {
                // 0xFF maps to ClockSource.Default, and the setter maps Default back to 0xFF, so
                // the pair round-trips.
                if (data[8] == 0xFF) return ClockSource.Default;

                return (ClockSource)data[8];
            }
            set
            {
                if (value == ClockSource.Default)
                {
                    data[8] = 0xFF;

                    return;
                }

                data[8] = (byte)value;
            }
        }

        public byte TaskPollInterval
        {
            get
            {
                // 0xFF reads as 6, so writing 255 reads back as 6 rather than 255.
                if (data[9] == 0xFF) return 6;

                return data[9];
            }
            set
            {
                data[9] = value;
            }
        }

        public byte IdleTimeBeforeSleep
        {
            get
            {
                if (data[10] == 0xFF) return 3;

                return data[10];
            }
            set
            {
                data[10] = value;
            }
        }

        public byte WakeFromSleepInterval
        {
            get
            {
                if (data[11] == 0xFF) return 12;

                return data[11];
            }
            set
            {
                data[11] = value;
            }
        }

        public RegistrationSource RegistrationSource
        {
            get
            {
                // Same 0xFF to Default mapping in both directions as ClockSource.
                if (data[12] == 0xFF) return RegistrationSource.Default;

                return (RegistrationSource)data[12];
            }
            set
            {
                if (value == RegistrationSource.Default)
                {
                    data[12] = 0xFF;

                    return;
                }

                data[12] = (byte)value;
            }
        }

        public AuxiliaryButtonFunction AuxiliaryButtonFunction
        {
            get
            {
                if (data[13] == 0xFF) return AuxiliaryButtonFunction.Default;

                return (AuxiliaryButtonFunction)data[13];
            }
            set
            {
                if (value == AuxiliaryButtonFunction.Default)
                {
                    data[13] = 0xFF;

                    return;
                }

                data[13] = (byte)value;
            }
        }

        private DataBundleControlEX dataControl = null;

        public DataBundleControlEX DataBundleControl
        {
            get
            {
                if (dataControl == null)
                {
                    dataControl = new DataBundleControlEX(ref data);
                }
                return dataControl;
            }
            set
            {
                dataControl = null;

                // Takes bytes 16-17 from the same offsets of the source control's buffer, which
                // must therefore be at least 18 bytes long or Array.Copy throws.
                Array.Copy(value.ToBytes(), 16, data, 16, 2);
            }
        }

        public byte DataBundleThreshold
        {
            get
            {
                if (data[18] == 0xFF) return 128;

                return data[18];
            }
            set
            {
                data[18] = value;
            }
        }

        public byte DataBundleDelay
        {
            get
            {
                if (data[19] == 0xFF) return 6;

                return data[19];
            }
            set
            {
                data[19] = value;
            }
        }
        
        public TachographSource TachographDownloadSource
        {
            get
            {
                // Byte 24 packs three two-bit fields: bits 7-6 download source, bits 5-4 mode
                // source, bits 3-2 driver decision support source; bits 1-0 are left alone here.
                // For 0xB4 (1011 0100) the three read as 2, 3 and 1.
                return (TachographSource)((data[24] & 0xC0) >> 6);
            }
            set
            {
                // Clears bits 7-6 first so the OR replaces the old field instead of merging with
                // it; only the low two bits of value survive the shift and byte cast.
                data[24] = (byte)(data[24] & 0x3F);

                data[24] |= (byte)((byte)value << 6);
            }
        }

        public TachographSource TachographModeSource
        {
            get
            {
                return (TachographSource)((data[24] & 0x30) >> 4);
            }
            set
            {
                // Value must be 0-3; a larger value shifted left by 4 reaches bits 7-6 and alters
                // the download source.
                data[24] = (byte)(data[24] & 0xCF);

                data[24] |= (byte)((byte)value << 4);
            }
        }

        public TachographSource DriverDecisionSupportSource
        {
            get
            {
                return (TachographSource)((data[24] & 0x0C) >> 2);
            }
            set
            {
                // Value must be 0-3; a larger value shifted left by 2 spills into bits 5-4.
                data[24] = (byte)(data[24] & 0xF3);

                data[24] |= (byte)((byte)value << 2);
            }
        }

        public SinceLastDefaults SinceLastDefault
        {
            get
            {
                // No unset mapping, so a blank buffer reads as (SinceLastDefaults)255.
                return (SinceLastDefaults)data[25];
            }
            set
            {
                data[25] = (byte)value;
            }
        }

        public byte DDSPollInterval
        {
            get
            {
                if (data[26] == 0xFF) return 2;

                return data[26];
            }
            set
            {
                data[26] = value;
            }
        }

        public byte CANAddress
        {
            get
            {
                // 0xFF reads as address 251; writing 255 reads back as 251.
                if (data[27] == 0xFF) return 251;

                return data[27];
            }
            set
            {
                data[27] = value;
            }
        }

        private SensorControl sensorControl = null;

        public SensorControl SensorControl
        {
            get
            {
                if (sensorControl == null)
                {
                    sensorControl = new SensorControl(ref data);
                }
                return sensorControl;
            }
            set
            {
                sensorControl = null;

                Array.Copy(value.ToBytes(), 32,data, 32, 2);
            }
        }

        /// <summary>
        /// Bytes 34, 35 and 36 hold the three sampling intervals, each reading 5 when the byte is
        /// 0xFF.
        /// </summary>
        public byte Analogue0SamplingInterval
        {
            get
            {
                if (data[34] == 255) return 5;

                return data[34];
            }
            set
            {
                data[34] = value;
            }
        }

        public byte Analogue1SamplingInterval
        {
            get
            {
                if (data[35] == 255) return 5;

                return data[35];
            }
            set
            {
                data[35] = value;
            }
        }

        public byte AccelerometerSamplingInterval
        {
            get
            {
                if (data[36] == 255) return 5;

                return data[36];
            }
            set
            {
                data[36] = value;
            }
        }

        public ushort Analogue0ThresholdLow
        {
            get
            {
                // 0xFFFF reads as 0 for the low threshold, whereas the matching high threshold has
                // no such mapping and a blank buffer reads 65535 there.
                var value = ByteArray.ToLittleEndianUInt16(data, 48);

                if (value == 65535) return 0;

                return value;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 48, 2);
            }
        }

        public ushort Analogue0ThresholdHigh
        {
            get
            {
                return ByteArray.ToLittleEndianUInt16(data, 50);
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 50, 2);
            }
        }

        public ushort Analogue1ThresholdLow
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 52);

                if (value == 65535) return 0;

                return value;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 52, 2);
            }
        }

        public ushort Analogue1ThresholdHigh
        {
            get
            {
                return ByteArray.ToLittleEndianUInt16(data, 54);
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 54, 2);
            }
        }

        public byte Analogue0Interval
        {
            get
            {
                // Bytes 56 and 57 read 6 when unset.
                if (data[56] == 255) return 6;

                return data[56];
            }
            set
            {
                data[56] = value;
            }
        }

        public byte Analogue1Interval
        {
            get
            {
                if (data[57] == 255) return 6;

                return data[57];
            }
            set
            {
                data[57] = value;
            }
        }

        public ushort AccelerometerThreshold
        {
            get
            {
                // No unset mapping: a blank buffer reads 65535.
                return ByteArray.ToLittleEndianUInt16(data, 58);
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16(value), 0, data, 58, 2);
            }
        }

        private FMSControl fmsControl = null;

        public FMSControl FMSControl
        {
            get
            {
                if (fmsControl == null)
                {
                    fmsControl = new FMSControl(ref data);
                }
                return fmsControl;
            }
            set
            {
                fmsControl = null;

                // Only byte 64 comes from the source control; byte 65 belongs to
                // InJourneyPollInterval.
                Array.Copy(value.ToBytes(), 64, data, 64, 1);
            }
        }

        public byte InJourneyPollInterval
        {
            get
            {
                if (data[65] == 255) return 6;

                return data[65];
            }
            set
            {
                data[65] = value;
            }
        }

        public uint FMSBaudRate
        {
            get
            {
                // The byte holds a divisor minus one: stored 7 gives 2000000 / 8 = 250000, and
                // 0xFF also reads as 250000 rather than 2000000 / 256.
                if (data[66] == 255) return 250000;

                return (uint)(2000000 / (data[66] + 1));
            }
            set
            {
                // Integer division truncates: 300000 gives 2000000 / 300000 = 6, stored 5, read
                // back 333333. A value of 0 throws DivideByZeroException, and a quotient above 256
                // does not fit the byte.
                data[66] = (byte)((2000000U / value) - 1);
            }
        }

        private IdleTimesEX idleTimes = null;

        public IdleTimesEX IdleTimes
        {
            get
            {
                if (idleTimes == null)
                {
                    idleTimes = new IdleTimesEX(ref data);
                }
                return idleTimes;
            }
            set
            {
                idleTimes = null;

                // Only byte 72 comes from the source control; byte 73 is HighEngineLoadThreshold.
                Array.Copy(value.ToBytes(), 72, data, 72, 1);
            }
        }

        public byte HighEngineLoadThreshold
        {
            get
            {
                // 0xFF reads as 90.
                if (data[73] == 255) return 90;

                return data[73];
            }
            set
            {
                data[73] = value;
            }
        }

        public decimal HeavyBrakingThreshold
        {
            get
            {
                var value = ByteArray.ToLittleEndianUInt16(data, 74);

                if (value == 65535) return 1.5M;

                // The raw word is divided by 92.16 and rounded to the nearest 0.25: raw 138 gives
                // 1.4974, times 4 is 5.99, rounded 6, divided by 4 is 1.5. 0xFFFF reads as 1.5.
                return Math.Round(value / 92.16M * 4, MidpointRounding.AwayFromZero) / 4;
            }
            set
            {
                // Scales by 92.16 and rounds half away from zero: 1.5 becomes 138.24, stored 138.
                // Negative values or values above about 711 fall outside ushort and the decimal
                // cast throws OverflowException.
                Array.Copy(ByteArray.FromLittleEndianUInt16((ushort)Math.Round(value * 92.16M, 0, MidpointRounding.AwayFromZero)), 0, data, 74, 2);
            }
        }

        public decimal HeavyAccelerationThreshold
        {
            get
            {
                // Same scaling, rounding and 1.5 default as HeavyBrakingThreshold, on bytes 76-77.
                var value = ByteArray.ToLittleEndianUInt16(data, 76);

                if (value == 65535) return 1.5M;

                return Math.Round(value / 92.16M * 4, MidpointRounding.AwayFromZero) / 4;
            }
            set
            {
                Array.Copy(ByteArray.FromLittleEndianUInt16((ushort)Math.Round(value * 92.16M, 0, MidpointRounding.AwayFromZero)), 0, data, 76, 2);
            }
        }

        /// <summary>
        /// No schema is provided; XmlSerializer calls ReadXml and WriteXml directly.
        /// </summary>
        public XmlSchema GetSchema()
        {
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            // Consumes the element and replaces data with the decoded bytes. Length is not checked
            // against maxSize, so a shorter image makes getters at higher offsets throw
            // IndexOutOfRangeException.
            data = ByteArray.FromHexString(reader.ReadElementContentAsString());
        }

        public void WriteXml(XmlWriter writer)
        {
            // Writes the whole buffer as hex text inside the current element.
            writer.WriteString(ByteArray.ToHexString(data));
        }
    }
}
