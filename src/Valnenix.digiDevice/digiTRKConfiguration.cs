/*
 * Holds a 24-byte configuration image in the inherited buffer with no typed properties. A blank
 * instance is all 0xFF, and the image goes to and from XML as one hex string that ReadXml decodes
 * into a new buffer without checking its length.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    [Serializable]
    public class digiTRKConfiguration : DeviceConfiguration, IXmlSerializable
    {
        private digiTRKConfiguration()
            : this(new byte[maxSize])
        {
            for (var i = 0; i < maxSize; i++) data[i] = 0xFF;
        }

        internal digiTRKConfiguration(byte[] data) : base (data)
        {
        }

        private static int maxSize = 24;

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
