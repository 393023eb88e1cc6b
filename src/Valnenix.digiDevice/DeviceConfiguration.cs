/*
 * Wraps a device configuration block as raw bytes, and each device-type subclass maps fixed
 * offsets of that one array to typed fields. XML serialization stores the whole block as a single
 * hex string. The setters write straight into the array, so ToBytes afterwards returns the edited
 * block.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// The device configuration (section 2) as the device gives it; the classes of each device type
	/// name its fields.
	/// </summary>
	[Serializable]
	public class DeviceConfiguration : IXmlSerializable
	{
		/// <summary>
		/// Every subclass property reads and writes this array. Its length is never checked, so a
		/// block shorter than a field's offset throws IndexOutOfRangeException when that field is
		/// used.
		/// </summary>
		protected byte[] data;

		internal DeviceConfiguration(byte[] data)
		{
			this.data = data;
		}

		/// <summary>
		/// Returns the held array itself, not a copy, so a caller's changes to it reach this
		/// configuration.
		/// </summary>
		public virtual byte[] ToBytes()
		{
			return data;
		}

		public XmlSchema GetSchema()
		{
			return null;
		}

		public void ReadXml(XmlReader reader)
		{
			// Replaces the array with the bytes of the element's hex text, so the new block's
			// length comes from that text.
			data = ByteArray.FromHexString(reader.ReadElementContentAsString());
		}

		public void WriteXml(XmlWriter writer)
		{
			writer.WriteString(ByteArray.ToHexString(data));
		}
	}

	/// <summary>
	/// digivu 2: byte 0 mass storage control, byte 1 download control, bytes 2-7 the standard
	/// download profile, byte 8 the extended options.
	/// </summary>
	[Serializable]
	public class digivu2Configuration : DeviceConfiguration
	{
		internal digivu2Configuration(byte[] data)
			: base(data)
		{
		}

		public MassStorageControl MassStorageControl
		{
			get { return new MassStorageControl(ref data, 0); }
			// The source is read at the same offset as the target, so value.ToBytes() must be laid
			// out like the whole block, with this field at byte 0.
			set { Array.Copy(value.ToBytes(), 0, data, 0, 1); }
		}

		public DownloadControl DownloadControl
		{
			get { return new DownloadControl(ref data, 1); }
			set { Array.Copy(value.ToBytes(), 1, data, 1, 1); }
		}

		public StandardDownloadProfile StandardDownloadProfile
		{
			get { return new StandardDownloadProfile(ref data, 2); }
			// Copies bytes 2 to 7 of value.ToBytes() into bytes 2 to 7 of the block, so that array
			// needs at least 8 bytes.
			set { Array.Copy(value.ToBytes(), 2, data, 2, 6); }
		}

		public ExtendedOptions ExtendedOptions
		{
			// The block must hold at least 9 bytes for this to work.
			get { return (ExtendedOptions)data[8]; }
			set { data[8] = (byte)value; }
		}
	}

	/// <summary>
	/// digivu 3: the layout of digivu 2.
	/// </summary>
	[Serializable]
	public class digivu3Configuration : digivu2Configuration
	{
		internal digivu3Configuration(byte[] data)
			: base(data)
		{
		}
	}

	/// <summary>
	/// digivu: byte 0 the extended options.
	/// </summary>
	[Serializable]
	public class digivuConfiguration : DeviceConfiguration
	{
		internal digivuConfiguration(byte[] data)
			: base(data)
		{
		}

		public ExtendedOptions ExtendedOptions
		{
			get { return (ExtendedOptions)data[0]; }
			set { data[0] = (byte)value; }
		}
	}

	[Serializable]
	public class digifobConfiguration : DeviceConfiguration
	{
		internal digifobConfiguration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digifobproConfiguration : DeviceConfiguration
	{
		internal digifobproConfiguration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digifobpro2Configuration : DeviceConfiguration
	{
		internal digifobpro2Configuration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digifobpro3Configuration : DeviceConfiguration
	{
		internal digifobpro3Configuration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digipostproConfiguration : DeviceConfiguration
	{
		internal digipostproConfiguration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digipostpro2Configuration : DeviceConfiguration
	{
		internal digipostpro2Configuration(byte[] data) : base(data) { }
	}

	[Serializable]
	public class digidlConfiguration : DeviceConfiguration
	{
		internal digidlConfiguration(byte[] data) : base(data) { }
	}
}
