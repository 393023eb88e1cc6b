using System;
using System.IO.Ports;
using System.Threading.Tasks;
using Valnenix.Files;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A Bluetooth link to a direct downloader. It carries the downloader's own 0x55 frames in
	/// command mode and, once switched to the VU, the VU's download protocol frames (format byte,
	/// target, source, length, data, checksum).
	/// </summary>
	internal abstract class BluetoothConnectionBase
	{
		protected BluetoothConnectionBase(string connectionPath)
		{
			ConnectionPath = connectionPath;
		}

		public string ConnectionPath { get; private set; }

		public DateTime LastCommandTime { get; protected set; }

		public event DataEventHandler DataReceived;
		public event DataEventHandler DataSent;

		public abstract Task<bool> Connect();

		public abstract void Disconnect();

		protected abstract Task Write(byte[] data);

		/// <summary>
		/// Reads count bytes, throwing <see cref="AcknowledgeTimeoutException"/> when they do not come.
		/// </summary>
		protected abstract Task<byte[]> Read(int count);

		public async Task Send(byte[] data)
		{
			LastCommandTime = DateTime.UtcNow;
			await Write(data);
			DataEventHandler handler = DataSent;
			if (handler != null)
				handler(this, new DataEventArgs(data));
		}

		/// <summary>
		/// Sends a frame of the downloader and returns the data of its acknowledge.
		/// </summary>
		public async Task<byte[]> ExecuteCommand(byte[] frame)
		{
			await Send(frame);
			return ConnectionBase.ParseReply(await ReadFrame(Protocol.PacketBytePosition.Data, header => header[2] << 8 | header[3]), () => { });
		}

		/// <summary>
		/// Sends a request to the VU and returns the data of its positive response. A negative
		/// response throws <see cref="TachographException"/>, or gives no data where <paramref name="emptyOnNegativeResponse"/> is set;
		/// "response pending" waits for the next one.
		/// </summary>
		public async Task<byte[]> ExecuteVUCommand(byte[] request, bool emptyOnNegativeResponse = false)
		{
			await Send(request);
			while (true)
			{
				byte[] frame = await ReadFrame(4, header => header[3]);
				byte[] data = ByteArray.Subbyte(frame, 4, frame.Length - 5);
				if (data.Length < 3 || data[0] != 0x7F)
					return data;
				if (data[2] == 0x78)
					continue;
				if (emptyOnNegativeResponse)
					return new byte[0];
				throw new TachographException(ByteArray.ToHexString(data)) { ErrorCode = data };
			}
		}

		private async Task<byte[]> ReadFrame(int headerLength, Func<byte[], int> dataLength)
		{
			byte[] header = await Read(headerLength);
			byte[] frame = ByteArray.Concat(header, await Read(dataLength(header) + 1));
			DataEventHandler handler = DataReceived;
			if (handler != null)
				handler(this, new DataEventArgs(frame));
			return frame;
		}
	}

	/// <summary>
	/// A downloader reached through the serial port of its Bluetooth serial profile.
	/// </summary>
	internal class SerialBluetoothConnection : BluetoothConnectionBase
	{
		private SerialPort port;

		public SerialBluetoothConnection(string comPort)
			: base(comPort)
		{
		}

		public override Task<bool> Connect()
		{
			try
			{
				port = new SerialPort(ConnectionPath, 115200) { ReadTimeout = DeviceManager.Settings.SerialPortDefaultRequestTimeout * 1000 };
				port.Open();
				return Task.FromResult(true);
			}
			catch (Exception)
			{
				port = null;
				return Task.FromResult(false);
			}
		}

		public override void Disconnect()
		{
			if (port != null)
				port.Close();
			port = null;
		}

		protected override Task Write(byte[] data)
		{
			if (port == null)
				throw new ConnectionClosedException();
			port.Write(data, 0, data.Length);
			return Task.CompletedTask;
		}

		protected override Task<byte[]> Read(int count)
		{
			if (port == null)
				throw new ConnectionClosedException();
			byte[] buffer = new byte[count];
			try
			{
				for (int offset = 0; offset < count; )
					offset += port.Read(buffer, offset, count - offset);
			}
			catch (TimeoutException)
			{
				throw new AcknowledgeTimeoutException();
			}
			return Task.FromResult(buffer);
		}
	}

	/// <summary>
	/// A downloader reached over Bluetooth LE. This system offers no Bluetooth LE link, so it never
	/// connects.
	/// </summary>
	internal class BluetoothLEConnection : BluetoothConnectionBase
	{
		public BluetoothLEConnection(string deviceId)
			: base(deviceId)
		{
		}

		public override Task<bool> Connect()
		{
			return Task.FromResult(false);
		}

		public override void Disconnect()
		{
		}

		protected override Task Write(byte[] data)
		{
			throw new ConnectionClosedException();
		}

		protected override Task<byte[]> Read(int count)
		{
			throw new ConnectionClosedException();
		}
	}
}
