using System;
using System.Collections;
using System.Collections.Generic;
using System.Threading;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// The digivu family devices connected over USB HID. Like the card readers, the list is scanned
	/// one second after it is made and again on every device arrival or removal.
	/// </summary>
	public class Devices : IEnumerable<Device>
	{
		private static readonly ushort[] ProductIDs = { 0x0a00, 0x0b00 };

		/// <summary>
		/// A scan asked for while one runs is dropped, not queued.
		/// </summary>
		private static bool inDetectConnections = false;

		private Dictionary<string, Device> devices = new Dictionary<string, Device>();
		private Dictionary<string, ConnectionBase> connections = new Dictionary<string, ConnectionBase>();

		public event DeviceConnectionEventHandler DeviceConnected;
		public event DeviceConnectionEventHandler DeviceDisconnected;

		protected virtual void OnDeviceConnected(DeviceConnectionEventArgs e)
		{
			DeviceConnectionEventHandler handler = DeviceConnected;
			if (handler != null) handler(this, e);
		}

		protected virtual void OnDeviceDisconnected(DeviceConnectionEventArgs e)
		{
			DeviceConnectionEventHandler handler = DeviceDisconnected;
			if (handler != null) handler(this, e);
		}

		internal Devices()
		{
			Connections.ConnectionAdded += Connections_Changed;
			Connections.ConnectionRemoved += Connections_Changed;

			Timer timer = null;
			timer = new Timer(o =>
			{
				timer.Dispose();

				DetectConnections();
			}, null, 1000, Timeout.Infinite);
		}

		internal void Close()
		{
			Connections.ConnectionAdded -= Connections_Changed;
			Connections.ConnectionRemoved -= Connections_Changed;

			foreach (string path in devices.Keys)
			{
				devices[path].Close();
				connections[path].Disconnect();
			}
		}

		public int Count
		{
			get { return devices.Count; }
		}

		/// <summary>
		/// The device at the connection path, or null.
		/// </summary>
		public Device this[string connectionPath]
		{
			get
			{
				Device device;
				return devices.TryGetValue(connectionPath, out device) ? device : null;
			}
		}

		public IEnumerator<Device> GetEnumerator()
		{
			return new List<Device>(devices.Values).GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		private void Connections_Changed(object sender, EventArgs e)
		{
			DetectConnections();
		}

		/// <summary>
		/// A device counts only if it opens, acknowledges and gives its identity.
		/// </summary>
		private Device AddDevice(ConnectionBase connection)
		{
			try
			{
				connection.Connect();
				connection.ExecuteCommand(Protocol.AskAcknowledge());

				Device device = new Device(connection);
				var identity = device.Identity;

				return device;
			}
			catch (Exception)
			{
				connection.Disconnect();
				return null;
			}
		}

		/// <summary>
		/// Known paths keep their device, new paths are opened and vanished ones closed; the events
		/// fire after the lists are swapped.
		/// </summary>
		private void DetectConnections()
		{
			Thread.CurrentThread.CurrentUICulture = DeviceManager.Settings.Language;

			if (inDetectConnections)
				return;

			try
			{
				inDetectConnections = true;

				var newDevices = new Dictionary<string, Device>();
				var newConnections = new Dictionary<string, ConnectionBase>();
				var actionsToFire = new List<Action>();
				var paths = new List<string>(ObveRix.Utilities.Hid.GetDevices(0x266B, ProductIDs));

				// Removals are told first, so a device that went and one that came are seen in order.
				foreach (string path in devices.Keys)
				{
					if (!paths.Contains(path))
					{
						Device device = devices[path];
						actionsToFire.Add(() => OnDeviceDisconnected(new DeviceConnectionEventArgs(device)));
						device.Close();
						connections[path].Disconnect();
					}
				}

				foreach (string path in paths)
				{
					if (newDevices.ContainsKey(path))
						continue;

					if (devices.ContainsKey(path))
					{
						newDevices.Add(path, devices[path]);
						newConnections.Add(path, connections[path]);
						continue;
					}

					ConnectionBase connection = new HIDConnection(path);
					Device device = AddDevice(connection);
					if (device != null)
					{
						newDevices.Add(path, device);
						newConnections.Add(path, connection);
						actionsToFire.Add(() => OnDeviceConnected(new DeviceConnectionEventArgs(device)));
					}
				}

				devices = newDevices;
				connections = newConnections;

				foreach (var action in actionsToFire)
					action();
			}
			finally
			{
				inDetectConnections = false;
			}
		}
	}

	/// <summary>
	/// Devices reached over a network; none are open until one connects.
	/// </summary>
	public class NetworkedDevices
	{
		internal NetworkedDevices()
		{
		}

		internal void Close()
		{
		}
	}
}
