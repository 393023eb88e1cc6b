using System.Collections;
using System.Collections.Generic;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// One configuration section of the device, kept as the bytes the device gives.
	/// </summary>
	public abstract class ConfigurationSection
	{
		protected byte[] data;

		protected ConfigurationSection(int length)
		{
			data = new byte[length];
		}

		protected ConfigurationSection(byte[] data)
		{
			this.data = data;
		}

		public byte[] ToBytes()
		{
			return data;
		}
	}

	/// <summary>
	/// Server of a connection (section 64; indexed section 113 for an access point).
	/// </summary>
	public class ServerConfiguration : ConfigurationSection
	{
		public ServerConfiguration() : base(128) { }
		public ServerConfiguration(byte[] data) : base(data) { }
	}

	/// <summary>
	/// Addressing of a LAN connection (section 65; indexed section 114).
	/// </summary>
	public class LANConnection : ConfigurationSection
	{
		public LANConnection() : base(64) { }
		public LANConnection(byte[] data) : base(data) { }
	}

	/// <summary>
	/// Proxy of a connection (section 79; indexed section 115).
	/// </summary>
	public class ProxyServer : ConfigurationSection
	{
		public ProxyServer() : base(128) { }
		public ProxyServer(byte[] data) : base(data) { }
	}

	/// <summary>
	/// A WiFi network (section 80; indexed section 116): 194 bytes, starting with the SSID.
	/// </summary>
	public class WiFiConnection : ConfigurationSection
	{
		public WiFiConnection() : base(194) { }
		public WiFiConnection(byte[] data) : base(data) { }

		public string SSID
		{
			get { return ByteArray.ToIA5String(data, 0, global::System.Math.Min(32, data.Length)); }
		}
	}

	/// <summary>
	/// The access point the device offers (section 81).
	/// </summary>
	public class WiFiAccessPoint : ConfigurationSection
	{
		public WiFiAccessPoint(byte[] data) : base(data) { }
	}

	/// <summary>
	/// A mobile network (sections 67 to 78): 96 bytes.
	/// </summary>
	public class MobileNetwork : ConfigurationSection
	{
		public MobileNetwork() : base(96) { }
		public MobileNetwork(byte[] data) : base(data) { }
	}

	/// <summary>
	/// The company card the device uses (section 124).
	/// </summary>
	public class CompanyCardId : ConfigurationSection
	{
		public CompanyCardId(byte[] data) : base(data) { }
	}

	/// <summary>
	/// A licence of a licence dongle: up to 1024 bytes.
	/// </summary>
	public class Licence : ConfigurationSection
	{
		public Licence(byte[] data) : base(data) { }
	}

	public class Licences : List<Licence>
	{
	}

	public class WiFiConnections : List<WiFiConnection>
	{
	}

	/// <summary>
	/// The mobile networks in the order the device tries them (section 66).
	/// </summary>
	public class MobileNetworks : List<MobileNetwork>
	{
		private readonly SetConfiguration setSequence;

		internal MobileNetworks(byte[] sequence, SetConfiguration setSequence)
		{
			Sequence = sequence;
			this.setSequence = setSequence;
		}

		public byte[] Sequence { get; private set; }

		public void SetSequence(byte[] sequence)
		{
			setSequence(sequence);
			Sequence = sequence;
		}
	}

	public class MobileNetworkInfo
	{
		internal MobileNetworkInfo(byte[] version, byte[] connectedNetwork, byte[] attachedNetworks)
		{
			Version = ByteArray.ToIA5String(version);
			ConnectedNetwork = ByteArray.ToIA5String(connectedNetwork);
			AttachedNetworks = ByteArray.ToIA5String(attachedNetworks);
		}

		public string Version { get; private set; }
		public string ConnectedNetwork { get; private set; }
		public string AttachedNetworks { get; private set; }
	}

	public class WiFiScanInfo
	{
		public WiFiScanInfo(byte channel, byte signal, string ssid)
		{
			Channel = channel;
			Signal = signal;
			SSID = ssid;
		}

		public byte Channel { get; private set; }
		public byte Signal { get; private set; }
		public string SSID { get; private set; }
	}

	public class WiFiScanInfoCollection : List<WiFiScanInfo>
	{
	}

	/// <summary>
	/// The ten WiFi access points of the device, each with its LAN, server and proxy settings;
	/// read from the device on first use.
	/// </summary>
	public class WiFiAccessPoints : IEnumerable<WiFiConnection>
	{
		private readonly WiFiAccessPointsReplace replace;
		private readonly WiFiAccessPointsClear clear;
		private readonly WiFiAccessPointsInsertAt insertAt;
		private SortedList<byte, object[]> points;

		internal WiFiAccessPoints(WiFiAccessPointsReplace replace, WiFiAccessPointsClear clear, WiFiAccessPointsInsertAt insertAt)
		{
			this.replace = replace;
			this.clear = clear;
			this.insertAt = insertAt;
		}

		private SortedList<byte, object[]> Points
		{
			get
			{
				if (points == null)
				{
					points = new SortedList<byte, object[]>();
					for (byte position = 0; position < 10; position++)
						insertAt(position);
				}
				return points;
			}
		}

		internal void InsertAt(byte position, WiFiConnection wifi, LANConnection lan, ServerConfiguration server, ProxyServer proxy)
		{
			(points ?? (points = new SortedList<byte, object[]>()))[position] = new object[] { wifi, lan, server, proxy };
		}

		public bool IsValid(WiFiConnection wifi)
		{
			return !string.IsNullOrEmpty(wifi.SSID);
		}

		public void Replace(byte position, WiFiConnection wifi, LANConnection lan, ServerConfiguration server, ProxyServer proxy)
		{
			replace(position, wifi, lan, server, proxy);
			InsertAt(position, wifi, lan, server, proxy);
		}

		public void Clear()
		{
			clear();
			points = null;
		}

		public IEnumerator<WiFiConnection> GetEnumerator()
		{
			foreach (object[] point in Points.Values)
				if (IsValid((WiFiConnection)point[0]))
					yield return (WiFiConnection)point[0];
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}
}
