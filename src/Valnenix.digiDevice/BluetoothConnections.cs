using System;
using System.Collections.Concurrent;
using System.IO;
using System.IO.Ports;
using System.Threading;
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
			return ConnectionBase.ParseReply(await ReadFrame(Protocol.PacketBytePosition.Data, header => header[Protocol.PacketBytePosition.Length] << 8 | header[Protocol.PacketBytePosition.Length + 1]), () => { });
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
	/// A downloader reached through the serial port of its Bluetooth serial profile. A reader thread
	/// queues what comes in, so that a reply can be waited for with a timeout.
	/// </summary>
	internal class SerialBluetoothConnection : BluetoothConnectionBase
	{
		private SerialPort port;
		private Stream input, output;
		private BlockingCollection<byte> received;

		public SerialBluetoothConnection(string comPort)
			: base(comPort)
		{
		}

		public override Task<bool> Connect()
		{
			try
			{
				if (Environment.OSVersion.Platform == PlatformID.Unix)
				{
					// Here the port is a character device (rfcomm, or one end of a pty pair) read as a file:
					// the serial port class sets modem lines that a pty lacks.
					input = new FileStream(ConnectionPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1);
					output = new FileStream(ConnectionPath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1);
				}
				else
				{
					port = new SerialPort(ConnectionPath, 115200);
					port.Open();
					input = output = port.BaseStream;
				}
				Stream reading = input;
				BlockingCollection<byte> queue = received = new BlockingCollection<byte>();
				new Thread(() =>
				{
					try
					{
						for (int b; (b = reading.ReadByte()) >= 0; )
							queue.Add((byte)b);
					}
					catch (Exception)
					{
					}
				}) { IsBackground = true }.Start();
				return Task.FromResult(true);
			}
			catch (Exception)
			{
				Disconnect();
				return Task.FromResult(false);
			}
		}

		public override void Disconnect()
		{
			if (input != null)
				input.Dispose();
			if (output != null)
				output.Dispose();
			if (port != null)
				port.Close();
			port = null;
			input = output = null;
		}

		protected override Task Write(byte[] data)
		{
			if (output == null)
				throw new ConnectionClosedException();
			// What came unasked (the VU's answers to requests sent without waiting) is not the reply to this.
			byte unasked;
			while (received.TryTake(out unasked))
			{
			}
			output.Write(data, 0, data.Length);
			output.Flush();
			return Task.CompletedTask;
		}

		protected override Task<byte[]> Read(int count)
		{
			if (input == null)
				throw new ConnectionClosedException();
			byte[] buffer = new byte[count];
			for (int offset = 0; offset < count; offset++)
				if (!received.TryTake(out buffer[offset], DeviceManager.Settings.SerialPortDefaultRequestTimeout * 1000))
					throw new AcknowledgeTimeoutException();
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
